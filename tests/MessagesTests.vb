' Tests the message side of the client against a local VkServer: each async test registers canned
' JSON answers per API method, calls the client, then checks both the parsed result and the
' decoded form body the server recorded. The synchronous tests work directly on the
' MessagesManager's dialog registry and on two value converters. The registry is shared state
' reached through ApiClient.CurrentManagers. For that reason the dialog test removes what it adds,
' and the resend test clears peer 404 before adding its own list.
Imports System.Collections.ObjectModel
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>Messages: the requests that send and load them, and the open-dialog bookkeeping.</summary>
<Collection("VkApi")>
Public Class MessagesTests
    ''' <summary>
    ''' Read on every access rather than cached, so it always returns what ApiClient.CurrentManagers
    ''' holds at that moment.
    ''' </summary>
    Private Shared ReadOnly Property Manager As Managers.MessagesManager.MessagesManager
        Get
            Return ApiClient.CurrentManagers.MessagesManager
        End Get
    End Property

    Public Sub New()
        ' xUnit builds a new instance for each test, so this Init call runs before every test in
        ' the class.
        MyJsonConvert.Init()
    End Sub

    <Fact>
    Public Async Function SendWritesThePeerTheTextAndWhatGoesWithIt() As Task
        Using server As New VkServer
            server.Answer("messages.send", "{""response"":512}")

            ' The first argument is a raw fragment, yet peer_id is expected to arrive as its own
            ' form field; the ampersand in the text must survive encoding, which Form checks after
            ' URL-decoding.
            Dim reply = Await ApiClient.CurrentClient.Messages.Send("peer_id=2000000005", "Привет & пока", "photo1_2", "7,8", "", "")

            Assert.Equal(512, CInt(reply))
            Dim form = server.Form("messages.send")
            Assert.Equal("2000000005", form("peer_id"))
            Assert.Equal("Привет & пока", form("message"))
            Assert.Equal("photo1_2", form("attachment"))
            Assert.Equal("7,8", form("forward_messages"))
        End Using
    End Function

    <Fact>
    Public Async Function HistoryComesWithItsReadStateAndTheAuthorsOfForwards() As Task
        Using server As New VkServer
            server.Answer("messages.getHistory", "{""response"":{""count"":2,""items"":[" &
                "{""id"":11,""from_id"":1,""out"":1,""peer_id"":401,""text"":""моё""}," &
                "{""id"":10,""from_id"":401,""out"":0,""peer_id"":401,""text"":""твоё"",""fwd_messages"":[{""from_id"":777,""text"":""цитата""}]}]," &
                """conversations"":[{""peer"":{""id"":401,""type"":""user""},""in_read"":10,""out_read"":9}]," &
                """profiles"":[{""id"":401,""first_name"":""Ира"",""last_name"":""Ко""}]}}")
            ' Only the forward's author 777 is missing from profiles, so users.get is expected to
            ' ask for that id alone, while 401 is named from the profiles list.
            server.Answer("users.get", "{""response"":[{""id"":777,""first_name"":""Лев"",""last_name"":""Ан""}]}")

            Dim history = Await ApiClient.CurrentClient.Messages.GetHistory(401)

            Assert.Equal({11, 10}, history.items.Select(Function(m) m.id))
            ' Message 11 is outgoing and its id exceeds out_read 9, so it is unread; message 10 is
            ' incoming and does not exceed in_read 10, so it is read.
            Assert.False(history.items(0).read_state)
            Assert.True(history.items(1).read_state)
            Assert.Equal("Ира Ко", UserManager.GetUser(401).full_name)
            Assert.Equal("777", server.Form("users.get")("user_ids"))
            Assert.Equal("Лев Ан", UserManager.GetUser(777).full_name)
            Assert.Equal("401", server.Form("messages.getHistory")("peer_id"))
        End Using
    End Function

    <Fact>
    Public Async Function WallRepliesWithNoForwardsGetTheirUserAuthorsAndNoCommunityIsAskedOfUsersGet() As Task
        Using server As New VkServer
            ' One wall reply comes from user 781 and one from -35, a negative id that the VK API
            ' uses for communities; users.get must be asked only for 781.
            server.Answer("messages.getHistory", "{""response"":{""count"":1,""items"":[" &
                "{""id"":14,""from_id"":403,""peer_id"":403,""attachments"":[{""type"":""wall_reply"",""wall_reply"":{""id"":4,""from_id"":781,""text"":""да""}}," &
                "{""type"":""wall_reply"",""wall_reply"":{""id"":5,""from_id"":-35,""text"":""нет""}}]}],""profiles"":[],""groups"":[]}}")
            server.Answer("users.get", "{""response"":[{""id"":781,""first_name"":""Ян"",""last_name"":""Бо""}]}")

            Dim attachments = (Await ApiClient.CurrentClient.Messages.GetHistory(403)).items(0).attachments

            Assert.Equal("781", server.Form("users.get")("user_ids"))
            Assert.Equal("Ян Бо", attachments(0).wall_reply.from_name)
            ' A wall reply carried inside a message is expected to be marked compact.
            Assert.True(attachments(0).wall_reply.isCompact)
        End Using
    End Function

    <Fact>
    Public Async Function AForwardInAResponseWithNoProfilesListGetsItsAuthor() As Task
        Using server As New VkServer
            ' The reply has no profiles key at all, and the forward's author must still be looked
            ' up.
            server.Answer("messages.getHistory", "{""response"":{""count"":1,""items"":[" &
                "{""id"":13,""from_id"":402,""peer_id"":402,""fwd_messages"":[{""from_id"":779,""text"":""цитата""}]}]}}")
            server.Answer("users.get", "{""response"":[{""id"":779,""first_name"":""Ян"",""last_name"":""Бо""}]}")

            Await ApiClient.CurrentClient.Messages.GetHistory(402)

            Assert.Equal("779", server.Form("users.get")("user_ids"))
        End Using
    End Function

    <Fact>
    Public Async Function ConversationsFillTheDialogListOncePerPeer() As Task
        Using server As New VkServer
            ' A user conversation with 120 unread and a chat whose local_id 6 gives peer id
            ' 2000000006.
            server.Answer("messages.getConversations", "{""response"":{""count"":2,""items"":[" &
                "{""conversation"":{""peer"":{""id"":402,""type"":""user""},""in_read"":5,""out_read"":5,""unread_count"":120},""last_message"":{""id"":5,""from_id"":402,""text"":""ку""}}," &
                "{""conversation"":{""peer"":{""id"":2000000006,""type"":""chat"",""local_id"":6},""chat_settings"":{""title"":""Беседа""}},""last_message"":{""id"":6,""text"":""всем""}}]," &
                """profiles"":[{""id"":402,""first_name"":""Ян""}]}}")
            Dim messages = ApiClient.CurrentClient.Messages

            Await messages.GetConversations("", "", False)
            ' The second identical load checks that entries are not duplicated per peer.
            Await messages.GetConversations("", "", False)

            ' Filtering to these two peers keeps entries that other tests left in the client's
            ' shared list out of the count.
            Assert.Equal(2, messages.ConversationWithMessagesList.Where(Function(c) c.conversation.peer_id = 402 OrElse c.conversation.peer_id = 2000000006).Count())
            Dim user = messages.ConversationWithMessages(402)
            Assert.Equal("Ян", user.user.first_name)
            ' An unread count of 120 is expected to display as the infinity sign rather than the
            ' number.
            Assert.Equal("∞", user.conversation.unread_string)
            Assert.Equal(6, messages.ConversationWithMessages(2000000006).conversation.chat_id)
            Assert.Null(messages.ConversationWithMessages(2000000006).user)
        End Using
    End Function

    <Fact>
    Public Sub OpenDialogsAreFoundByPeerAndFragmentUntilRemoved()
        Manager.AddDialog(New vk_list With {.items = New ObservableCollection(Of message)}, 403)
        ' A chat dialog is added with peer 0 and chat id 7, and must then be found under peer
        ' 2000000007 and under the fragment "chat_id=7".
        Manager.AddDialog(New vk_list With {.items = New ObservableCollection(Of message)}, 0, 7)

        Assert.True(Manager.ContainsPeerId(403))
        Assert.Equal(7, Manager.GetDialogForPeerId(2000000007).ChatId)
        Assert.Same(Manager.GetDialogForPeerId(2000000007), Manager.GetDialogFromFragment("chat_id=7"))
        Manager.Remove(0, 7)
        Manager.Remove(403)
        Assert.False(Manager.ContainsPeerId(2000000007))
        Assert.Null(Manager.GetDialogForPeerId(403))
    End Sub

    <Fact>
    Public Sub TheTypingLineWithNoDialogYetShowsItsDotsWithoutAName()
        Dim line As New Converter.HideTypingTextBlock
        ' With no dialog and no name, the expected text is just a space, the typing resource text
        ' and the dots.
        Assert.Equal(" " & Global.MicroVK.My.Resources.is_typing & "..",
                     line.Convert({"..", Nothing, Nothing}, GetType(String), Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub TheInverseVisibilityOfThreeValuesFoldsAsThatOfTwo()
        Dim fold As New Converter.MyVisibilityMultiConverter
        ' Visibility.Visible is 0, Visibility.Collapsed 2.
        Assert.Equal(2, CInt(fold.Convert({0, 0}, Nothing, "inverse", Nothing)))
        ' Inverse with three values: all Visible gives Collapsed, while one Hidden (1) among them
        ' gives Visible, just as with two values.
        Assert.Equal(2, CInt(fold.Convert({0, 0, 0}, Nothing, "inverse", Nothing)))
        Assert.Equal(0, CInt(fold.Convert({1, 0, 0}, Nothing, "inverse", Nothing)))
    End Sub

    <Fact>
    Public Async Function ResendSendsTheKeptRequestAndDropsTheFailedCopy() As Task
        Using server As New VkServer
            server.Answer("messages.send", "{""response"":600}")
            ' The failed message keeps its original request in Tag as URL parameters, with params
            ' holding the raw peer fragment.
            Dim failed As New message With {.text = "ещё раз", .IsError = True,
                .Tag = {{"params", "peer_id=404"}, {"attachment", "doc1_2"}, {"forward_messages", "3"}}.ToUrlParameter()}
            Dim sent As New message With {.id = 1, .text = "уже ушло", .Tag = "params=peer_id%3D404&"}
            Manager.Remove(404)
            Manager.AddDialog(New vk_list With {.items = New ObservableCollection(Of message) From {sent, failed}}, 404)

            Manager.ReSend(failed, 404, 0)
            ' Resending the already-sent message is expected to send nothing, which the
            ' single-request check at the end confirms.
            Manager.ReSend(sent, 404, 0)
            ' ReSend is not awaited, so this polls for up to 100 × 20 ms, about two seconds, until
            ' the failed copy leaves the list.
            For i = 1 To 100
                If Not Manager.GetDialogForPeerId(404).items.Contains(failed) Then Exit For
                Await Task.Delay(20)
            Next

            Assert.Equal({sent}, Manager.GetDialogForPeerId(404).items)
            Dim form = server.Form("messages.send")
            Assert.Equal("404", form("peer_id"))
            Assert.Equal("ещё раз", form("message"))
            Assert.Equal("doc1_2", form("attachment"))
            Assert.Equal("3", form("forward_messages"))
            Assert.Single(server.Requests.Where(Function(r) r.Key = "messages.send"))
        End Using
    End Function
End Class
