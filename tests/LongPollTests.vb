Imports System.Collections.ObjectModel
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Imports MicroVK.MicroVKTypes
Imports Newtonsoft.Json

''' <summary>Long-poll updates, from the server's JSON to their effect on the dialogs and the pop-ups.</summary>
<Collection("VkApi")>
Public Class LongPollTests
    Private Shared ReadOnly Parser As Api.Ex.LongPollServerParser = ApiClient.CurrentClient.LongPollServerParser

    Private Shared Function Apply(updates As String) As List(Of NotificationModel)
        Return Parser.Apply(JsonConvert.DeserializeObject(Of LongPoolServerUpdates)("{""ts"":""2"",""updates"":" & updates & "}"))
    End Function

    Private Shared Function OpenDialog(userId As Integer, chatId As Integer, ParamArray items As message()) As Managers.MessagesManager.MicroVKDialog
        Dim manager = ApiClient.CurrentManagers.MessagesManager
        manager.Remove(userId, chatId)
        manager.AddDialog(New vk_list With {.items = New ObservableCollection(Of message)(items)}, userId, chatId)
        Return manager.GetDialogForPeerId(Api.Ex.ApiHelper.GetPeerId(userId, chatId))
    End Function

    <Fact>
    Public Async Function TheReaderAsksTheServerWithItsKeyAndAppliesWhatComes() As Task
        Using server As New VkServer
            server.Answer("messages.getLongPollServer", "{""response"":{""key"":""k1"",""server"":""" & server.Url.Replace("http://", "") & "/lp"",""ts"":""10""}}")
            server.Answer("/lp", "{""ts"":""11"",""updates"":[[61,301,1]]}")
            Dim dialog = OpenDialog(301, 0)

            Parser.Start()
            For i = 1 To 100
                If dialog.IsTyping Then Exit For
                Await Task.Delay(50)
            Next
            Parser.Stop()

            Assert.True(dialog.IsTyping)
            Assert.Equal("3", server.Form("messages.getLongPollServer")("lp_version"))
            Dim ask = server.Form("/lp")
            Assert.Equal("a_check", ask("act"))
            Assert.Equal("k1", ask("key"))
            Assert.Equal("3", ask("version"))
        End Using
    End Function

    <Fact>
    Public Sub NewMessagesGoToTheirDialogsAndBecomePopUps()
        OtherApi.MyUser = New user With {.id = 1}
        Dim userDialog = OpenDialog(302, 0)
        Dim chatDialog = OpenDialog(0, 3)

        Dim popUps = Apply("[[4,101,1,302,1500000000,""привет"",{}],[4,102,0,2000000003,1500000000,""hi"",{""from"":""9""}],[4,103,2,302,1500000001,""ответ"",{}],[5,101,1,302,1500000002,""правка"",{}]]")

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
        Assert.Equal({4, 4, 40}, popUps.Select(Function(n) n.type))
        Assert.Equal({"user_id=302", "chat_id=3", "user_id=302"}, popUps.Select(Function(n) n.tag))
    End Sub

    <Fact>
    Public Sub ReadEventsMarkTheMessagesRead()
        Dim dialog = OpenDialog(303, 0,
            New message With {.id = 1, .out = True}, New message With {.id = 2, .out = True},
            New message With {.id = 3}, New message With {.id = 4}, New message With {.id = 5, .out = True})
        dialog.unread = 3

        Dim popUps = Apply("[[7,303,1],[6,303,4],[3,5,1,303],[3,2,8,303],[3,3,1,303]]")

        Assert.Equal({True, False, True, True, True}, dialog.items.Select(Function(m) m.read_state))
        Assert.Equal(0, dialog.unread)
        Dim readReceipt = popUps.Single()
        Assert.Equal(MicroVKTypes.NotificationType.MessageDelete, CType(readReceipt.type, MicroVKTypes.NotificationType))
        Assert.Same(dialog.items(4), readReceipt.Message)
    End Sub

    <Fact>
    Public Sub TypingAndFriendsComingOnline()
        Dim dialog = OpenDialog(304, 0)
        Dim chat = OpenDialog(0, 4)

        Dim popUps = Apply("[[61,304,1],[62,305,4],[8,-306,4,1500000000],[9,-306,1,1500000000]]")

        Assert.True(dialog.IsTyping)
        Assert.True(chat.IsTyping)
        Assert.Equal(305, chat.TypingUserId)
        Assert.Equal({61, 62, 8, 9}, popUps.Select(Function(n) n.type))
        Assert.Equal({0, 4, 0, 0}, popUps.Select(Function(n) n.chat_id))
        Assert.Equal("(Android)", popUps(2).text)
        Assert.Equal(306, popUps(3).user_id)
    End Sub
End Class
