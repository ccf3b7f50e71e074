Imports System.Net
Imports System.Threading
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.Api.Ex.LongPoolEvents
Imports MicroVK.ApiTypes
Imports MicroVK.MicroVKTypes
Imports Newtonsoft.Json

Namespace Api.Ex
    ''' <summary>
    ''' Reads the client's long-poll server (version MicroVKConst.LpVersion) while the user is
    ''' signed in, and applies each event: messages to the open dialogs and the dialog list, read
    ''' state, typing, and the pop-up notifications. MaxMsgId is the highest message id seen so far.
    ''' </summary>
    Public Class LongPollServerParser
        Inherits VkClientBase

        Public Property MaxMsgId As Integer

        Private _cancellation As CancellationTokenSource

        ''' <summary>Starts reading; while it reads, a second Start does nothing.</summary>
        Public Sub Start()
            If _cancellation IsNot Nothing Then Return
            _cancellation = New CancellationTokenSource
            Call RunAsync(_cancellation.Token)
        End Sub

        Public Sub [Stop]()
            _cancellation?.Cancel()
            _cancellation = Nothing
        End Sub

        Private Async Function RunAsync(token As CancellationToken) As Task
            Dim server As LongPollServer = Nothing
            While Not token.IsCancellationRequested
                If server Is Nothing Then server = Await Client.Messages.GetLongPollServer()
                Dim updates = If(server Is Nothing, Nothing, Await ReadAsync(server))
                If token.IsCancellationRequested Then Return
                If updates Is Nothing Then
                    ' No network or no server: try again a little later.
                    Await Task.Delay(5000)
                    Continue While
                End If
                ' failed 1: only ts is stale; 2: the key expired; 3: key and ts expired.
                If updates.failed >= 2 Then
                    server = Nothing
                Else
                    server.ts = updates.ts
                    If updates.failed = 0 Then
                        ' A batch that cannot be read is reported and passed over; reading goes on.
                        Try
                            Dim notifications = Await ApplyAsync(updates)
                            If notifications.Any() Then NotificationsManager.ShowNotify(notifications)
                        Catch ex As Exception
                            MetricaManager.ReportError(ex.Message, ex)
                        End Try
                    End If
                End If
            End While
        End Function

        ''' <summary>
        ''' One wait on the server, reached with the scheme the API is reached with; mode 2 asks for
        ''' the attachments and 64 for the platform of a friend online. Nothing when the server
        ''' cannot be reached.
        ''' </summary>
        Friend Async Function ReadAsync(server As LongPollServer) As Task(Of LongPoolServerUpdates)
            Dim text As String
            If ApiTests.IsCacheLongPool Then
                text = Await ApiTests.LoadLongPollUpdatesAsync()
            Else
                Dim scheme = New Uri(MicroVkApi.DomainApi).Scheme
                Dim url = $"{scheme}://{server.server}?act=a_check&key={server.key}&ts={server.ts}&wait=25&mode=66&version={MicroVKConst.LpVersion}"
                Try
                    Using web As New MyWebClient(35)
                        web.Encoding = System.Text.Encoding.UTF8
                        text = Await web.DownloadStringTaskAsync(url)
                    End Using
                Catch ex As WebException
                    NetworkManager.AddError(ex)
                    Return Nothing
                End Try
            End If
            Return JsonConvert.DeserializeObject(Of LongPoolServerUpdates)(text)
        End Function

        ''' <summary>
        ''' Applies a batch of updates; gives the pop-ups they make, in order.
        ''' </summary>
        Friend Async Function ApplyAsync(updates As LongPoolServerUpdates) As Task(Of List(Of NotificationModel))
            updates.UpdateInfo(Client)
            Dim notifications As New List(Of NotificationModel)
            For Each e In updates.infos
                Dim notification = Await ApplyEventAsync(e)
                If notification IsNot Nothing Then notifications.Add(notification)
            Next
            Return notifications
        End Function

        Private Async Function ApplyEventAsync(e As LongPoolEvent) As Task(Of NotificationModel)
            Dim messages = Managers.MessagesManager
            Dim peerId = ApiHelper.GetPeerId(e.user_id, e.chat_id)
            Dim dialog = messages.GetDialogForPeerId(peerId)
            Select Case e.type
                Case Enums.LongPollEvent.NewMessage, Enums.LongPollEvent.EditMessage
                    Dim isOut = e.flags.HasFlag(Api.Messages.MessageFlags.Outbox)
                    Dim message = dialog?.items?.FirstOrDefault(Function(m) m.id = e.message_id)
                    ' The event only names attachments, forwards and a chat action: a new message
                    ' with them is taken whole from messages.getById before it is shown.
                    If message Is Nothing AndAlso e.type = Enums.LongPollEvent.NewMessage AndAlso
                        (e.attachments?.Any() OrElse e.fwd IsNot Nothing OrElse e.source_act <> Enums.ChatActions.none) Then
                        message = (Await Client.Messages.GetById(e.message_id.ToString()))?.items?.FirstOrDefault()
                    End If
                    If message Is Nothing Then message = New message
                    message.ApplyServerUpdate(e)
                    message.chat_id = e.chat_id
                    message.from_id = If(isOut, If(OtherApi.MyUser?.id, 0), e.from_id)
                    If e.type = Enums.LongPollEvent.EditMessage Then Return Nothing
                    If dialog IsNot Nothing AndAlso Not dialog.items.Contains(message) Then
                        dialog.items.Add(message)
                        If Not isOut Then dialog.unread += 1
                    End If
                    Await UpdateConversationAsync(peerId, message, isOut)
                    ' One's own messages make no pop-up; a group chat's message is type 40, a private one 4.
                    If isOut Then Return Nothing
                    Return New NotificationModel With {
                        .type = If(e.chat_id > 0, MicroVKTypes.NotificationType.MessageAddChat, MicroVKTypes.NotificationType.MessageAdd),
                        .user_id = message.from_id, .chat_id = e.chat_id, .text = message.text, .Message = message,
                        .tag = ApiHelper.GetFragment(e.user_id, e.chat_id)}
                Case Enums.LongPollEvent.ResetMessageFlags
                    If Not e.flags.HasFlag(Api.Messages.MessageFlags.Unread) Then Return Nothing
                    Dim message = dialog?.items?.FirstOrDefault(Function(m) m.id = e.message_id)
                    If message IsNot Nothing Then message.read_state = True
                    ' The pop-up tells of one's own message read; reading an incoming one makes none.
                    If message IsNot Nothing AndAlso Not message.out Then Return Nothing
                    Return New NotificationModel With {
                        .type = MicroVKTypes.NotificationType.MessageDelete, .user_id = e.user_id, .chat_id = e.chat_id,
                        .text = message?.text, .Message = message, .tag = ApiHelper.GetFragment(e.user_id, e.chat_id)}
                Case Enums.LongPollEvent.ReadingAllIncomingMessages, Enums.LongPollEvent.ReadAllOutgoingMessages
                    ' Every message of that side up to message_id is read now.
                    Dim isOut = e.type = Enums.LongPollEvent.ReadAllOutgoingMessages
                    If dialog?.items IsNot Nothing Then
                        For Each message In dialog.items.Where(Function(m) m.out = isOut AndAlso m.id <= e.message_id)
                            message.read_state = True
                        Next
                    End If
                    If Not isOut AndAlso dialog IsNot Nothing Then dialog.unread = 0
                    If Not isOut Then Client.Messages.ResetUnread(peerId)
                    Return Nothing
                Case Enums.LongPollEvent.FriendOnline, Enums.LongPollEvent.FriendOffline
                    ' The online state itself was set while the event was parsed; an open dialog with
                    ' the friend asks for its new last activity.
                    If dialog IsNot Nothing Then Await dialog.UpdateLastActivityAsync()
                    Return New NotificationModel With {
                        .type = e.type, .user_id = e.user_id,
                        .text = "(" & Client.Messages.DeviceNames.GetSafeValue(e.platform_id) & ")"}
                Case Enums.LongPollEvent.UserTypesTextInDialog, Enums.LongPollEvent.UserTypesTextInChat
                    dialog?.SetActivity(True, e.user_id)
                    Return New NotificationModel With {.type = e.type, .user_id = e.user_id, .chat_id = e.chat_id,
                        .tag = ApiHelper.GetFragment(e.user_id, e.chat_id)}
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Puts the message at the top of the dialog list as its conversation's last message and
        ''' counts it unread when it came in. A conversation not loaded yet is taken from
        ''' messages.getConversationsById, whose count already has the message.
        ''' </summary>
        Private Async Function UpdateConversationAsync(peerId As Integer, message As message, isOut As Boolean) As Task
            Dim conversation As conversation_with_message = Nothing
            If Not Client.Messages.ConversationWithMessages.TryGetValue(peerId, conversation) Then
                conversation = (Await Client.Messages.GetConversationsById(peerId.ToString()))?.FirstOrDefault()
                If conversation Is Nothing Then Return
                Client.Messages.ConversationWithMessages(peerId) = conversation
            ElseIf Not isOut Then
                conversation.conversation.unread_count += 1
            End If
            conversation.last_message = message
            Client.Messages.ConversationWithMessagesList.Remove(conversation)
            Client.Messages.ConversationWithMessagesList.Insert(0, conversation)
        End Function
    End Class
End Namespace
