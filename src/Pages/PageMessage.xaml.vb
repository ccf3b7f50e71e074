Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' The messages page: the list of dialogs, the tabs of the open dialogs (each its message list and
''' send box) and, beside them, PageMessageUserInfo for the active one. The fragment opens a
''' dialog: user_id, chat_id, start_message_id, forward_messages, and compact=1 for a dialog in a
''' window of its own.
''' </summary>
Public Class PageMessage
    Implements IContent

    Private Shared ReadOnly Property Manager As Managers.MessagesManager.MessagesManager
        Get
            Return ApiClient.CurrentManagers.MessagesManager
        End Get
    End Property

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
        ' Hands the manager this page's tab control; UpdateStatus reads the selected tab back
        ' through the manager and returns early while this has not run yet.
        Manager.DialogsTabControl = DialogsTabControl
        ' The list box is bound to the client's own collection, not to a copy of it.
        DialogsListBox.ItemsSource = ApiClient.CurrentClient.Messages.ConversationWithMessagesList
        ' The user is signed in from here on: the long poll runs and the dialog list loads once.
        ApiClient.CurrentClient.LongPollServerParser.Start()
        ' A refresh runs only while that list is empty, so returning to the page keeps the dialogs
        ' already loaded.
        If ApiClient.CurrentClient.Messages.ConversationWithMessagesList.Count = 0 Then Manager.RefreshDialog()
    End Sub

    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        Dim userId = e.Fragment.GetIntParameter("user_id")
        Dim chatId = e.Fragment.GetIntParameter("chat_id")
        ' A fragment with neither id set opens nothing.
        If userId = 0 AndAlso chatId = 0 Then Return
        ' With compact=1 the dialog opens in a new FloatDialogWindow and the page's tabs stay as
        ' they are.
        If e.Fragment.GetIntParameter("compact") = 1 Then
            Dim window As New FloatDialogWindow
            window.Open(userId, chatId, e.Fragment.GetParameter("start_message_id"), e.Fragment.GetParameter("forward_messages"))
            Return
        End If
        OpenDialog(userId, chatId, e.Fragment.GetParameter("start_message_id"), e.Fragment.GetParameter("forward_messages"))
    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub

    ''' <summary>Selects the dialog's tab, opening it first when it is not open.</summary>
    Private Sub OpenDialog(userId As Integer, chatId As Integer, startMessageId As String, forwardMessages As String)
        ' This fragment string identifies a dialog's tab. It is stored in each MyTabItem's
        ' Description, and OpenDialog and UpdateStatus both match tabs by it, so opening a peer a
        ' second time here reuses its tab.
        Dim fragment = ApiHelper.GetFragment(userId, chatId)
        Dim tab = DialogsTabControl.Items.OfType(Of MyTabItem).FirstOrDefault(Function(item) item.Description = fragment)
        If tab Is Nothing Then
            Dim conversation As conversation_with_message = Nothing
            ' TryGetValue leaves conversation as Nothing when the peer is not among the loaded
            ' conversations; the title is then built from the user id alone.
            ApiClient.CurrentClient.Messages.ConversationWithMessages.TryGetValue(ApiHelper.GetPeerId(userId, chatId), conversation)
            Dim title = If(conversation Is Nothing, New Converter.ConverterNameGet().Convert(userId, GetType(String), Nothing, Nothing).ToString(),
                           New Converter.DialogGetName().Convert(conversation, GetType(String), False, Nothing).ToString())
            tab = New MyTabItem With {.Description = fragment, .RawTitle = title, .Title = title, .Content = New DialogView(userId, chatId, startMessageId)}
            Dim closeItem As New MenuItem With {.Header = "Закрыть"}
            ' The menu handlers capture userId and chatId and close through the manager rather
            ' than removing the tab here.
            AddHandler closeItem.Click, Sub() Manager.CloseDialog(userId, chatId)
            Dim closeOthersItem As New MenuItem With {.Header = "Закрыть остальные"}
            AddHandler closeOthersItem.Click, Sub() Manager.CloseOtherDialog(userId, chatId)
            Dim shortcutItem As New MenuItem With {.Header = "Ярлык на рабочий стол"}
            ' The link uses the plain user id for a private dialog and "c" plus the chat id for a
            ' chat (chat 5 gives sel=c5). The icon is the user's photo or the chat's photo_50,
            ' which ?. turns into Nothing when the conversation or its settings are missing.
            AddHandler shortcutItem.Click, Sub() ProtocolHandler.UrlShortcutToDesktop(title, "microvk://im?sel=" & If(chatId = 0, userId.ToString, "c" & chatId),
                If(chatId = 0, New Converter.ConverterGetPhoto().Convert(userId, GetType(String), Nothing, Nothing), conversation?.conversation.chat_settings?.photo?.photo_50),
                ApiHelper.GetPeerId(userId, chatId).ToString)
            tab.ContextMenu = New ContextMenu With {.ItemsSource = {closeItem, closeOthersItem, shortcutItem}}
            DialogsTabControl.Items.Add(tab)
        End If
        ' Forward ids also reach a tab that was already open, replacing the ids it had. The
        ' trailing comma is trimmed, so "12,13," becomes "12,13".
        If Not forwardMessages.IsNullOrEmpty() Then DirectCast(tab.Content, DialogView).SendControl1.ForwardMessages = forwardMessages.TrimEnd(","c)
        ' Changing the selected tab raises the selection handler below, which marks the dialog
        ' read and loads its info frame.
        DialogsTabControl.SelectedItem = tab
    End Sub

    Private Sub DialogsListBox_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim conversation = TryCast(DialogsListBox.SelectedItem, conversation_with_message)
        If conversation Is Nothing Then Return
        Dim peerId = conversation.conversation.peer_id
        ' The peer id is split back into a user id and a chat id for the manager.
        Manager.OpenDialog(ApiHelper.PeerIdToUserId(peerId), ApiHelper.PeerIdToChatId(peerId))
        ' Clearing the selection lets the same dialog be picked again. The event this raises is
        ' ignored by the Nothing check above.
        DialogsListBox.SelectedItem = Nothing
    End Sub

    Private Sub DialogsTabControl_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' SelectionChanged is routed and bubbles up from selectors inside a tab, such as its
        ' message list, so only the tab control's own changes go on.
        If e.OriginalSource IsNot DialogsTabControl Then Return
        Dim view = TryCast(TryCast(DialogsTabControl.SelectedItem, MyTabItem)?.Content, DialogView)
        If view Is Nothing Then Return
        ' CurrentUserId is set only for a private dialog; a chat sets it to 0.
        Manager.CurrentUserId = If(view.ChatId = 0, view.UserId, 0)
        Manager.ActiveControlDialogListBox = view.DialogListBox
        view.DialogListBox.MarkAsRead()
        ' Passing empty text makes the status show the peer's last activity.
        UpdateStatus(view.UserId, view.ChatId, "")
        ' Both ids go into the info page's fragment even when one of them is 0.
        UserInfoFrame.Source = New Uri("PageMessageUserInfo.xaml#" & {{"user_id", view.UserId.ToString}, {"chat_id", view.ChatId.ToString}}.ToUrlParameter(), UriKind.RelativeOrAbsolute)
    End Sub

    ''' <summary>
    ''' Shows text as the status line of the open dialog when it is the given peer's; an empty text
    ''' shows the peer's last activity.
    ''' </summary>
    Public Sub UpdateStatus(user_id As Integer, chat_id As Integer, text As String)
        Dim tab = TryCast(ApiClient.CurrentManagers.MessagesManager.DialogsTabControl?.SelectedItem, MyTabItem)
        ' A status for a peer whose tab is not selected is dropped, so a background dialog cannot
        ' overwrite the visible line.
        If tab Is Nothing OrElse tab.Description <> ApiHelper.GetFragment(user_id, chat_id) Then Return
        ' The last-activity converter is given the selected tab itself.
        StatusTextBlock.Text = If(text.IsNullOrEmpty(), New Converter.LastActivityToStringConverter().Convert(tab, GetType(String), Nothing, Nothing)?.ToString(), text)
    End Sub
End Class
