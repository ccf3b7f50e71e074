Imports System.Collections.ObjectModel
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Imports MicroVK.MicroVKTypes
Imports Newtonsoft.Json

''' <summary>
''' Long-poll updates, from the server's JSON (version 3: a message event is [4, id, flags, peer,
''' time, text, extra, attachments]) to their effect on the dialogs, the dialog list and the pop-ups.
''' </summary>
<Collection("VkApi")>
Public Class LongPollTests
    Private Shared ReadOnly Parser As Api.Ex.LongPollServerParser = ApiClient.CurrentClient.LongPollServerParser
    Private Shared ReadOnly Messages As Api.Messages = ApiClient.CurrentClient.Messages

    Private Shared Function ApplyAsync(updates As String) As Task(Of List(Of NotificationModel))
        Return Parser.ApplyAsync(JsonConvert.DeserializeObject(Of LongPoolServerUpdates)("{""ts"":""2"",""updates"":" & updates & "}"))
    End Function

    Private Shared Function OpenDialog(userId As Integer, chatId As Integer, ParamArray items As message()) As Managers.MessagesManager.MicroVKDialog
        Dim manager = ApiClient.CurrentManagers.MessagesManager
        manager.Remove(userId, chatId)
        manager.AddDialog(New vk_list With {.items = New ObservableCollection(Of message)(items)}, userId, chatId)
        Return manager.GetDialogForPeerId(Api.Ex.ApiHelper.GetPeerId(userId, chatId))
    End Function

    ''' <summary>A loaded conversation of the dialog list, at its end, with unread incoming messages.</summary>
    Private Shared Function ListedConversation(peerId As Integer, unread As Integer) As conversation_with_message
        Dim conversation As New conversation_with_message With {
            .conversation = New Api.conversation With {.peer = New Api.peer With {.id = peerId}, .unread_count = unread}}
        Messages.ConversationWithMessages(peerId) = conversation
        Messages.ConversationWithMessagesList.Add(conversation)
        Return conversation
    End Function

    <Fact>
    Public Async Function TheReaderAsksTheServerWithItsKeyAndGoesOnPastABatchItCannotRead() As Task
        Using server As New VkServer
            server.Answer("messages.getLongPollServer", "{""response"":{""key"":""k1"",""server"":""" & server.Url.Replace("http://", "") & "/lp"",""ts"":""10""}}")
            server.Answer("/lp", "{""ts"":""11"",""updates"":[[4]]}")
            Dim dialog = OpenDialog(301, 0)

            Parser.Start()
            For i = 1 To 200
                ' The server is asked again after the batch it cannot read: give it one it can.
                If server.Requests.Count >= 3 Then server.Answer("/lp", "{""ts"":""12"",""updates"":[[61,301,1]]}")
                If dialog.IsTyping Then Exit For
                Await Task.Delay(50)
            Next
            Parser.Stop()

            Assert.True(dialog.IsTyping)
            Assert.Equal("3", server.Form("messages.getLongPollServer")("lp_version"))
            Dim ask = server.Form("/lp")
            Assert.Equal("a_check", ask("act"))
            Assert.Equal("k1", ask("key"))
            Assert.Equal("66", ask("mode"))
            Assert.Equal("3", ask("version"))
        End Using
    End Function

    <Fact>
    Public Async Function NewMessagesGoToTheirDialogsTheTopOfTheListAndThePopUps() As Task
        OtherApi.MyUser = New user With {.id = 1}
        Dim userDialog = OpenDialog(302, 0)
        Dim chatDialog = OpenDialog(0, 3)
        Dim userConversation = ListedConversation(302, 2)
        Dim chatConversation = ListedConversation(2000000003, 0)

        Dim popUps = Await ApplyAsync("[[4,101,1,302,1500000000,""привет"",{""title"":"" ... ""},{}],[4,102,1,2000000003,1500000000,""hi"",{""from"":""9""},{}]," &
            "[4,103,2,302,1500000001,""ответ"",{},{}],[5,101,1,302,1500000002,""правка"",{},{}]]")

        Assert.Equal({101, 103}, userDialog.items.Select(Function(m) m.id))
        Dim incoming = userDialog.items(0)
        Assert.Equal("правка", incoming.text)
        Assert.Equal(302, incoming.from_id)
        Assert.False(incoming.read_state)
        Assert.Equal(1, userDialog.unread)
        Assert.Equal(1, userDialog.items(1).from_id)
        Dim chatMessage = chatDialog.items.Single()
        Assert.Equal(2000000003, chatMessage.peer_id)
        Assert.Equal(9, chatMessage.from_id)
        Assert.Equal("c3", chatMessage.Key)
        Assert.Equal({userConversation, chatConversation}, Messages.ConversationWithMessagesList.Take(2))
        Assert.Same(userDialog.items(1), userConversation.last_message)
        Assert.Equal(3, userConversation.conversation.unread_count)
        Assert.Equal(1, chatConversation.conversation.unread_count)
        ' One's own message (103) makes no pop-up; a chat's is type 40, a private one 4.
        Assert.Equal({4, 40}, popUps.Select(Function(n) n.type))
        Assert.Equal({"user_id=302", "chat_id=3"}, popUps.Select(Function(n) n.tag))
        Assert.Equal(9, popUps(1).user_id)
    End Function

    <Fact>
    Public Async Function AMessageWithAnAttachmentFromAPeerNotListedIsTakenFromTheApi() As Task
        Using server As New VkServer
            server.Answer("messages.getById", "{""response"":{""count"":1,""items"":[{""id"":201,""from_id"":310,""peer_id"":310,""text"":"""",""date"":1500000000," &
                """attachments"":[{""type"":""photo"",""photo"":{""id"":5,""owner_id"":310,""sizes"":[]}}]}],""profiles"":[{""id"":310,""first_name"":""Оля""}]}}")
            server.Answer("messages.markAsRead", "{""response"":1}")
            server.Answer("messages.getConversationsById", "{""response"":{""count"":1,""items"":[{""peer"":{""id"":310,""type"":""user""},""in_read"":200,""unread_count"":1}]}}")
            Dim dialog = OpenDialog(310, 0)
            Messages.ConversationWithMessages.Remove(310)

            Dim popUp = (Await ApplyAsync("[[4,201,1,310,1500000000,"""",{},{""attach1_type"":""photo"",""attach1"":""310_5""}]]")).Single()

            Dim message = dialog.items.Single()
            Assert.Equal(Api.Enums.AttachmentsTypes.photo, message.attachments.Single().type)
            Assert.Equal("201", server.Form("messages.getById")("message_ids"))
            Assert.Same(message, popUp.Message)
            Assert.Equal("Оля", UserManager.GetUser(310).first_name)
            Dim conversation = Messages.ConversationWithMessagesList(0)
            Assert.Same(conversation, Messages.ConversationWithMessages(310))
            Assert.Same(message, conversation.last_message)
            Assert.Equal("Оля", conversation.user.first_name)
            Assert.Equal(1, conversation.conversation.unread_count)
            ' Read on this side, the badge is gone at once.
            Api.Ex.ApiHelper.MarkAllMessagesAsRead(310, 0, ApiClient.CurrentClient)
            Assert.Equal(0, conversation.conversation.unread_count)

            ' A chat action, which the event names as the API does, is completed the same way.
            server.Answer("messages.getById", "{""response"":{""count"":1,""items"":[{""id"":202,""from_id"":5,""peer_id"":2000000007,""action"":{""type"":""chat_title_update"",""text"":""Новое""}}]}}")
            Dim chat = OpenDialog(0, 7)
            ListedConversation(2000000007, 0)
            Await ApplyAsync("[[4,202,1,2000000007,1500000001,"""",{""from"":""5"",""source_act"":""chat_title_update"",""source_text"":""Новое""},{}]]")
            Assert.Equal(Api.Enums.ChatActions.title_update, chat.items.Single().action.type)
        End Using
    End Function

    <Fact>
    Public Async Function ReadEventsMarkTheMessagesReadAndClearTheBadge() As Task
        Dim dialog = OpenDialog(303, 0,
            New message With {.id = 1, .out = True}, New message With {.id = 2, .out = True},
            New message With {.id = 3}, New message With {.id = 4}, New message With {.id = 5, .out = True})
        dialog.unread = 3
        Dim conversation = ListedConversation(303, 3)

        Dim popUps = Await ApplyAsync("[[7,303,1],[6,303,4],[3,5,1,303],[3,2,8,303],[3,3,1,303]]")

        Assert.Equal({True, False, True, True, True}, dialog.items.Select(Function(m) m.read_state))
        Assert.Equal(0, dialog.unread)
        Assert.Equal(0, conversation.conversation.unread_count)
        Dim readReceipt = popUps.Single()
        Assert.Equal(MicroVKTypes.NotificationType.MessageDelete, CType(readReceipt.type, MicroVKTypes.NotificationType))
        Assert.Same(dialog.items(4), readReceipt.Message)
    End Function

    <Fact>
    Public Async Function TypingAndFriendsComingOnline() As Task
        Using server As New VkServer
            server.Answer("messages.getLastActivity", "{""response"":{""online"":1,""time"":1500000000}}")
            Dim dialog = OpenDialog(304, 0)
            Dim chat = OpenDialog(0, 4)
            Dim friendDialog = OpenDialog(306, 0)

            Dim popUps = Await ApplyAsync("[[61,304,1],[62,305,4],[8,-306,4,1500000000],[9,-306,1,1500000000]]")

            Assert.True(dialog.IsTyping)
            Assert.True(chat.IsTyping)
            Assert.Equal(305, chat.TypingUserId)
            Assert.Equal({61, 62, 8, 9}, popUps.Select(Function(n) n.type))
            Assert.Equal({0, 4, 0, 0}, popUps.Select(Function(n) n.chat_id))
            Assert.Equal("(Android)", popUps(2).text)
            Assert.Equal(306, popUps(3).user_id)
            Assert.True(friendDialog.LastActivity.online)
            Assert.Equal("306", server.Form("messages.getLastActivity")("user_id"))
        End Using
    End Function

    <Fact>
    Public Async Function LastActivityIsAskedAgainAnHourAndTwoMinutesAfterTheLastCheck() As Task
        Using server As New VkServer
            server.Answer("messages.getLastActivity", "{""response"":{""online"":0,""time"":1500000000}}")
            Dim dialog = OpenDialog(307, 0)
            GetType(Managers.MessagesManager.MicroVKDialog).GetField("_lastActivityCheckTime", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(dialog, Now.AddMinutes(-62))

            Await dialog.UpdateLastActivityAsync()

            Assert.Equal("307", server.Form("messages.getLastActivity")("user_id"))
        End Using
    End Function
End Class
