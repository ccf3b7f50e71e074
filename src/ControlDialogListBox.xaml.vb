Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' The message list of one open dialog. It loads the history, registers the dialog with
''' MessagesManager, marks it read and keeps the selection in the manager; the actions of
''' PageMessageUserInfo work on the selected messages.
''' </summary>
Public Class ControlDialogListBox
    Public Property UserId As Integer
    Public Property ChatId As Integer

    ''' <summary>The send box of this dialog; a reply puts the selected messages there.</summary>
    Public Property SendControl1 As SendControl

    Private ReadOnly Property Manager As Managers.MessagesManager.MessagesManager
        Get
            Return ApiClient.CurrentManagers.MessagesManager
        End Get
    End Property

    Private ReadOnly Property SelectedMessages As List(Of ApiTypes.message)
        Get
            Return ListBox1.SelectedItems.OfType(Of ApiTypes.message).ToList()
        End Get
    End Property

    ''' <summary>
    ''' Loads the newest page of the history (from start_message_id when given), oldest first, and
    ''' registers the dialog with its tab; Nothing when the history cannot be had.
    ''' </summary>
    Public Async Function LoadAsync(user_id As Integer, chat_id As Integer, tab As MyTabItem, start_message_id As String) As Task(Of Managers.MessagesManager.MicroVKDialog)
        UserId = user_id
        ChatId = chat_id
        Dim peerId = ApiHelper.GetPeerId(user_id, chat_id)
        Dim history = Await ApiClient.CurrentClient.Messages.GetHistory(peerId, 0, 50, start_message_id)
        LoadingTextBlock.Visibility = Visibility.Collapsed
        If history Is Nothing Then Return Nothing
        history.items = New ObservableCollection(Of ApiTypes.message)(If(history.items, New ObservableCollection(Of ApiTypes.message)).Reverse())
        history.DialogTabItem = tab
        history.ListBoxDialog = ListBox1
        Manager.Remove(user_id, chat_id)
        Manager.AddDialog(history, user_id, chat_id)
        Dim dialog = Manager.GetDialogForPeerId(peerId)
        ListBox1.ItemsSource = dialog.items
        AddHandler dialog.items.CollectionChanged, AddressOf Items_OnCollectionChanged
        ScrollToEnd()
        MarkAsRead()
        Return dialog
    End Function

    Private Sub Items_OnCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.Action <> NotifyCollectionChangedAction.Add Then Return
        ScrollToEnd()
        ' A message that comes while the dialog is on screen is read at once.
        If IsVisible AndAlso Not OtherApi.IsWindowsNotActive() Then MarkAsRead()
    End Sub

    Private Sub ScrollToEnd()
        If ListBox1.Items.Count > 0 Then ListBox1.ScrollIntoView(ListBox1.Items(ListBox1.Items.Count - 1))
    End Sub

    Private Sub ListBox1_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Manager.SetSelectedMessages(Me)
    End Sub

    Public Sub ReSend()
        For Each message In SelectedMessages.Where(Function(m) m.IsError)
            Manager.ReSend(message, UserId, ChatId)
        Next
    End Sub

    Public Sub CopyMessages()
        Manager.CopyMessages(SelectedMessages)
    End Sub

    ''' <summary>Answers in this dialog: the selected messages go with the next message sent.</summary>
    Public Sub ReplyMessagesToActiveDialog()
        If SendControl1 Is Nothing Then Return
        SendControl1.ForwardMessages = String.Join(",", SelectedMessages.Select(Function(m) m.id))
        SendControl1.SRichTextBox1.Focus()
    End Sub

    ''' <summary>Forwards the selected messages to a dialog or person picked in the search flyout.</summary>
    Public Sub ForwardMessages()
        Manager.ReplyMessages(SelectedMessages)
    End Sub

    Public Sub MarkAsRead()
        ApiHelper.MarkAllMessagesAsRead(UserId, ChatId, ApiClient.CurrentClient)
    End Sub

    ''' <summary>Marks the selected messages important, or not when the first of them already is.</summary>
    Public Async Sub MarkAsImportant()
        Dim messages = SelectedMessages
        If Not messages.Any() Then Return
        Dim important = Not messages(0).important
        Dim changed = Await ApiClient.CurrentClient.Messages.MarkAsImportant(String.Join(",", messages.Select(Function(m) m.id)), important)
        If changed Is Nothing Then Return
        For Each message In messages.Where(Function(m) changed.Contains(m.id))
            message.important = important
        Next
        Manager.SetSelectedMessages(Me)
    End Sub

    Public Async Sub DeleteMessages()
        Dim messages = SelectedMessages
        If Not messages.Any() Then Return
        Dim deleted = Await ApiClient.CurrentClient.Messages.Delete(String.Join(",", messages.Select(Function(m) m.id)))
        If deleted Is Nothing Then Return
        Dim items = TryCast(ListBox1.ItemsSource, ObservableCollection(Of ApiTypes.message))
        For Each message In messages.Where(Function(m) CInt(deleted(m.id.ToString)) = 1)
            items?.Remove(message)
        Next
    End Sub
End Class
