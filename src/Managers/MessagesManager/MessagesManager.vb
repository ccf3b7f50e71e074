' Tracks open chat dialogs and the actions taken on them. MicroVKDialog wraps a message list with
' its own typing and last-activity state and raises change notifications for bindings.
' MessagesManager keys these dialogs by the peer id from ApiHelper.GetPeerId. It keeps them in
' step with the tabs of DialogsTabControl, whose Description holds the same user_id/chat_id
' fragment. It also copies, forwards and resends messages and opens a dialog page in the main
' window.
Imports System.Threading.Tasks
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients

Namespace Managers.MessagesManager
Public Class MicroVKDialog
    Inherits ApiTypes.vk_list
#Region "Fields"


    Private _isTyping As Boolean

    Private _typingUserId As Integer

    Public TypingUserName As String

    Private _lastActivity As ApiTypes.lastActivity

    Private _lastActivityCheckTime As DateTime

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Takes the count, unread counter, items and UI references from the given list. The two ids
    ''' are stored as given and default to 0.
    ''' </summary>
    Sub New(vkList As ApiTypes.vk_list, Optional user_id As Integer = 0, Optional chat_id As Integer = 0)

        count = vkList.count
        unread = vkList.unread
        items = vkList.items
        DialogTabItem = vkList.DialogTabItem
        ListBoxDialog = vkList.ListBoxDialog
        UserId = user_id
        ChatId = chat_id
    End Sub

#End Region

#Region "Properties"

    Public Property UserId As Integer


    Public Property ChatId As Integer


    Public Property LastActivity As ApiTypes.lastActivity
        Get
            Return _lastActivity
        End Get
        Set(value As ApiTypes.lastActivity)
            _lastActivity = value
            OnPropertyChanged("LastActivity")
        End Set
    End Property

    Public Property IsTyping As Boolean
        Get
            Return _isTyping
        End Get
        Set(value As Boolean)
            _isTyping = value
            OnPropertyChanged("IsTyping")
        End Set
    End Property

    Public Property TypingUserId As Integer
        Get
            Return _typingUserId
        End Get
        Set(value As Integer)
            _typingUserId = value
            OnPropertyChanged("TypingUserId")
        End Set
    End Property

    Public ReadOnly Property User As ApiTypes.user
        Get
            ' Looked up in UserManager on every read and never stored in the dialog.
            Return UserManager.Get(UserId)
        End Get
    End Property
#End Region

#Region "Methods"

    Public Sub SetActivity(is_typing As Boolean, Optional user_id As Integer = Nothing)
        ' An omitted user_id is 0. Group chats (ChatId > 0) show the sender's full name and
        ' private dialogs only the first name. IsTyping is set last, so its change notification
        ' fires after TypingUserId and TypingUserName are already updated.
        TypingUserId = user_id
        If ChatId > 0 Then
            TypingUserName = (New Converter.ConverterNameGet()).Convert(user_id, GetType(String), Nothing, Nothing).ToString
        Else
            TypingUserName = (New Converter.GetFirstName()).Convert(user_id, GetType(String), Nothing, Nothing).ToString
        End If
        IsTyping = is_typing

    End Sub

    Public Async Function UpdateLastActivityAsync() As Task
        ' Allows one fetch per five minutes. The check time starts at DateTime.MinValue, so the
        ' first call always fetches. It is stamped before the await, so calls that arrive during
        ' the fetch are skipped too. Example: after a fetch at 10:00, a call at 10:04 returns and
        ' one at 10:05 fetches again.
        If (Now - _lastActivityCheckTime).TotalMinutes < 5 Then Return

        _lastActivityCheckTime = Now

        Await ForceUpdateLastActivityAsync()
    End Function

    Public Async Function ForceUpdateLastActivityAsync() As Task
        Me.LastActivity = Await ApiClients.ApiClient.CurrentClient.Messages.GetLastActivity(Me.UserId)
        ' With no result, UserManager's online state is left as it was; otherwise the fetched
        ' online flag is passed to it.
        If Me.LastActivity Is Nothing Then Return
        UserManager.UpdateOnline(Me.UserId, Me.LastActivity.online)
    End Function

#End Region

End Class

Public Class MessagesManager
Inherits VkClientBase
#Region "Fields"


    Public ActiveControlDialogListBox As ControlDialogListBox

    Public CurrentUserId As Integer

    Public DialogsTabControl As TabControl

    Private ReadOnly _dialogs As New Dictionary(Of Integer, MicroVKDialog)

    Private _selectedMessages As List(Of ApiTypes.message)


#End Region

#Region "Properties"


    Public Property SelectedMessages As List(Of ApiTypes.message)
        Get
            Return _selectedMessages
        End Get
        Set(value As List(Of ApiTypes.message))
            _selectedMessages = value
            OnPropertyChanged("SelectedMessages")
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub AddDialog(vkList As ApiTypes.vk_list, Optional user_id As Integer = 0, Optional chat_id As Integer = 0)

        ' Dictionary.Add throws ArgumentException when a dialog with the same peer id is already
        ' registered.
        _dialogs.Add(ApiHelper.GetPeerId(user_id, chat_id), New MicroVKDialog(vkList, user_id, chat_id))
    End Sub

    Public Sub Clear()
        _dialogs.Clear()
    End Sub

    Public Sub CloseDialog(Optional user_id As Integer = Nothing, Optional chat_id As Integer = Nothing)
        Dim fragment = ApiHelper.GetFragment(user_id, chat_id)

        ' Walks backwards so that removing a tab does not shift the indices still to be visited.
        For i = DialogsTabControl.Items.Count - 1 To 0 Step -1
            Dim tabItem As MyTabItem = TryCast(DialogsTabControl.Items(i), MyTabItem)

            If tabItem.Description = fragment Then DialogsTabControl.Items.Remove(tabItem)
        Next

        ' Also drops the dialog entry; a peer id that is not registered is ignored.
        Remove(user_id, chat_id)
    End Sub

    Public Sub CloseOtherDialog(user_id As Integer, chat_id As Integer)
        Dim fragment = ApiHelper.GetFragment(user_id, chat_id)

        For i = DialogsTabControl.Items.Count - 1 To 0 Step -1
            Dim tabItem As MyTabItem = TryCast(DialogsTabControl.Items(i), MyTabItem)

            If tabItem.Description <> fragment Then
                DialogsTabControl.Items.Remove(tabItem)
                ' The ids are parsed back from the tab's fragment, so the matching dialog entry
                ' goes with its tab.
                Remove(tabItem.Description.GetIntParameter("user_id"), tabItem.Description.GetIntParameter("chat_id"))
            End If

        Next
    End Sub

    Public Function ContainsPeerId(peer_id As Integer) As Boolean
        Return _dialogs.ContainsKey(peer_id)
    End Function

    Public Sub CopyMessages(messages As IEnumerable(Of ApiTypes.message))
        Dim clipboardText As New System.Text.StringBuilder
        For Each m In messages
            ' Each line reads "[date] author: text"; authors not in UserManager are shown with the
            ' unknown resource string.
            clipboardText.AppendFormat("[{0}] {1}: {2}", New Converter.DateConvert().Convert(m.date, Nothing, Nothing, Nothing), If(UserManager.Contains(m.from_id), UserManager.GetUser(m.from_id).full_name, My.Resources.unknown), m.text)
            clipboardText.AppendLine()
        Next
        Clipboard.Clear()
        Clipboard.SetDataObject(clipboardText.ToString)
    End Sub

    Public Sub OpenDialog(Optional user_id As Integer = 0, Optional chat_id As Integer = 0, Optional start_message_id As String = "", Optional forward_messages As String = "", Optional forceCompact As Integer = Nothing)
        ' Every argument becomes a query parameter of the page fragment; an omitted forceCompact
        ' is 0.
        Dim url = "Pages/PageMessage.xaml#?" & New String(,) {{"user_id", user_id.ToString}, {"chat_id", chat_id.ToString}, {"start_message_id", start_message_id}, {"forward_messages", forward_messages}, {"compact", forceCompact.ToString}}.ToUrlParameterWithRandom

        OtherApi.MyWindow1.ContentSource = New Uri(url, UriKind.RelativeOrAbsolute)
        ' Only a non-compact open shows, activates and restores the window; a compact open only
        ' changes its content.
        If forceCompact = 0 Then
            OtherApi.MyWindow1.Show()
            OtherApi.MyWindow1.Activate()
            OtherApi.MyWindow1.WindowState = WindowState.Normal
        End If

    End Sub

    Public Sub Remove(Optional user_id As Integer = Nothing, Optional chat_id As Integer = Nothing)
        If _dialogs.ContainsKey(ApiHelper.GetPeerId(user_id, chat_id)) Then _dialogs.Remove(ApiHelper.GetPeerId(user_id, chat_id))
    End Sub

    Public Sub ReplyMessages(messages As IEnumerable(Of ApiTypes.message))
        Dim mids As New System.Text.StringBuilder
        For Each m In messages
            ' Each id is followed by a comma, so ids 5 and 7 give "5,7,".
            mids.Append(m.Id & ",")
        Next
        OtherApi.MyWindow1?.ShowFlyout(MahApps.Metro.Controls.Position.Left, "Content/ContentSearch.xaml#mode=forward_messages&selectIndex=1&forward_messages=" & mids.ToString, "", False, 0, False)
    End Sub

    Public Function GetDialogForPeerId(peerId As Integer) As MicroVKDialog
        Return _dialogs.GetSafeValue(peerId)
    End Function

    Public Sub SetSelectedMessages(controlDialogListBox As ControlDialogListBox)
        ' Keeps only the selected items that are messages and remembers this list box as the
        ' active one.
        SelectedMessages = controlDialogListBox.ListBox1.SelectedItems.OfType(Of ApiTypes.message).ToList
        ActiveControlDialogListBox = controlDialogListBox
    End Sub

    Public Function GetDialogFromFragment(fragment As String) As MicroVKDialog
        ' Uses the same fragment format as the tab descriptions, so it finds the dialog behind a
        ' tab.
        Dim user_id = fragment.GetIntParameter("user_id")
        Dim chat_id = fragment.GetIntParameter("chat_id")
        Dim peerId = ApiHelper.GetPeerId(user_id, chat_id)

        Return GetDialogForPeerId(peerId)
    End Function

    Public Async Sub RefreshDialog()
        ' Both conversation caches are emptied before the list is fetched again. As an Async Sub
        ' it cannot be awaited by callers.
        ApiClients.ApiClient.CurrentClient.Messages.ConversationWithMessagesList.Clear()
        ApiClients.ApiClient.CurrentClient.Messages.ConversationWithMessages.Clear()
        Await ApiClients.ApiClient.CurrentClient.Messages.GetConversations("", "", False)

    End Sub

    Public Async Sub ReSend(m As ApiTypes.message, user_id As Integer, chat_id As Integer)
        ' Only failed messages that carry a Tag are resent. The Tag string holds the params,
        ' attachment, forwarded ids and audio file that the send call needs.
        If m IsNot Nothing AndAlso m.IsError AndAlso m.Tag IsNot Nothing Then
            Dim tag = m.Tag.ToString
            Await ApiClients.ApiClient.CurrentClient.Messages.Send(tag.GetParameter("params"), m.text, tag.GetParameter("attachment"), tag.GetParameter("forward_messages"), "", tag.GetParameter("audio_msg_file"))
            Dim peerId = ApiHelper.GetPeerId(user_id, chat_id)
            ' After sending, the failed copy is removed from the dialog's items when that dialog
            ' is registered.
            If ApiClients.ApiClient.CurrentManagers.MessagesManager.ContainsPeerId(peerId) Then
                ApiClients.ApiClient.CurrentManagers.MessagesManager.GetDialogForPeerId(peerId).items.Remove(m)
            End If

        End If
    End Sub

#End Region

End Class
End Namespace
