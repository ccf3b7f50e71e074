' A navigation page shows a user's details next to a panel of actions for selected messages.
' Fragment navigation reads user_id and chat_id. While the page is shown, it listens for
' PropertyChanged on the shared messages manager. A selection change shows or hides the panel and
' refreshes the important box and the resend button from the first selected message. Each action
' button passes its work to the manager's active dialog list box.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Ex.ApiClients

Partial Public Class PageMessageUserInfo : Inherits UserControl : Implements IContent

    Private user_id As Integer
    Private chat_id As Integer

    Public Overloads Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        Me.user_id = GetIntParameter(e.Fragment, "user_id")
        Me.chat_id = GetIntParameter(e.Fragment, "chat_id")

        ' Only a zero chat_id binds the page to the user from UserManager. For any other chat_id,
        ' DataContext keeps its earlier value.
        If chat_id = 0 Then
            DataContext = UserManager.GetUser(user_id)
        End If
    End Sub

    Public Overloads Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
        ' The manager outlives the page; OnNavigatedTo attaches the handler again.
        RemoveHandler ApiClient.CurrentManagers.MessagesManager.PropertyChanged, AddressOf OnMessageManagerPropertyChanged
    End Sub

    Public Overloads Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
        ' Removing first means repeated OnNavigatedTo calls without an OnNavigatedFrom still leave
        ' a single handler. Removing a handler that isn't attached does nothing.
        RemoveHandler ApiClient.CurrentManagers.MessagesManager.PropertyChanged, AddressOf OnMessageManagerPropertyChanged
        AddHandler ApiClient.CurrentManagers.MessagesManager.PropertyChanged, AddressOf OnMessageManagerPropertyChanged
    End Sub

    Private Sub OnMessageManagerPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        If e.PropertyName = NameOf(ApiClient.CurrentManagers.MessagesManager.SelectedMessages) Then
            ' Any nonzero count shows the panel. For example, one selected message makes it
            ' visible and zero selected collapses it.
            If ApiClient.CurrentManagers.MessagesManager.SelectedMessages.Count > 0 Then
                Me.MessagesOptionItemsControl.Visibility = Visibility.Visible
            Else
                Me.MessagesOptionItemsControl.Visibility = Visibility.Collapsed
            End If
            ' The box and the button follow the selection, not only the panel's showing.
            MessagesOptionItemsControl_OnIsVisibleChanged(Me, Nothing)
        End If
    End Sub

    Public Overloads Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom

    End Sub

    Private Sub PageMessageUserInfo_OnInitialized(sender As Object, e As EventArgs)
        ' The panel starts hidden until a selection change makes it visible.
        Me.MessagesOptionItemsControl.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' This runs both when the panel's visibility changes and when it is called directly with
    ''' Nothing, which is safe because the event arguments are never read. With no selection, the
    ''' box and button keep their last state.
    ''' </summary>
    Private Sub MessagesOptionItemsControl_OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        Dim selected_message = SelectedMessage
        If selected_message IsNot Nothing Then
            Me.markAsImportantCheckBox.IsChecked = selected_message.important
            If selected_message.IsError Then
                Me.ReSendButton.Visibility = Visibility.Visible
            Else
                Me.ReSendButton.Visibility = Visibility.Collapsed
            End If
        End If
    End Sub

    Private Shared ReadOnly Property SelectedMessage As ApiTypes.message
        Get
            ' ?. returns Nothing when the manager has no selection list, and FirstOrDefault
            ' returns Nothing when the list is empty, so callers get Nothing in both cases.
            Return ApiClient.CurrentManagers.MessagesManager.SelectedMessages?.FirstOrDefault()
        End Get
    End Property

    Private Sub ReSendButton_OnClick(sender As Object, e As RoutedEventArgs)
        ' Each action button works on the manager's current dialog list, not on anything this page
        ' holds.
        ApiClient.CurrentManagers.MessagesManager.ActiveControlDialogListBox.ReSend()
    End Sub

    Private Sub CopyButton_OnClick(sender As Object, e As RoutedEventArgs)
        ApiClient.CurrentManagers.MessagesManager.ActiveControlDialogListBox.CopyMessages()
    End Sub

    Private Sub ReplyButton_OnClick(sender As Object, e As RoutedEventArgs)
        ApiClient.CurrentManagers.MessagesManager.ActiveControlDialogListBox.ReplyMessagesToActiveDialog()
    End Sub

    Private Sub ForwardButton_OnClick(sender As Object, e As RoutedEventArgs)
        ApiClient.CurrentManagers.MessagesManager.ActiveControlDialogListBox.ForwardMessages()
    End Sub

    Private Sub EditButton_OnClick(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub MarkAsReadButton_OnClick(sender As Object, e As RoutedEventArgs)
        ApiClient.CurrentManagers.MessagesManager.ActiveControlDialogListBox.MarkAsRead()
    End Sub

    Private Sub MarkAsImportantButton_OnClick(sender As Object, e As RoutedEventArgs)
        ApiClient.CurrentManagers.MessagesManager.ActiveControlDialogListBox.MarkAsImportant()
    End Sub

    Private Sub DeleteButton_OnClick(sender As Object, e As RoutedEventArgs)
        ApiClient.CurrentManagers.MessagesManager.ActiveControlDialogListBox.DeleteMessages()
    End Sub
End Class
