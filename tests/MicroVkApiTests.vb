' Tests how API calls become requests and what comes back on failure, reading the form bodies
' VkServer records: empty arguments, raw fragments, service-token calls, text with reserved
' characters, error replies, an unreachable server and malformed JSON. Each VkServer constructor
' points the shared client's DomainApi at its own port, so the server is always created before the
' call it serves.
Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>The request path: how a call is written, and what an error or a broken reply gives.</summary>
<Collection("VkApi")>
Public Class MicroVkApiTests
    Public Sub New()
        MyJsonConvert.Init()
    End Sub

    <Fact>
    Public Async Function EmptyValuesAreLeftOutAndRawFragmentsPassThrough() As Task
        Using server As New VkServer
            server.Answer("friends.get", "{""response"":{""count"":1,""items"":[{""id"":7,""first_name"":""A""}]}}")
            server.Answer("newsfeed.get", "{""response"":{""items"":[]}}")

            ' The field list is expected to be comma-joined, order defaults to "hints", and
            ' list_id and user_id are left out because no value was given.
            Dim friends = Await ApiClient.CurrentClient.Friends.Get(fields:={fields.photo_50, fields.photo_100})
            ' The raw fragment must be split into its start_from and count fields, with the slash
            ' kept.
            Await ApiClient.CurrentClient.Newsfeed.Get("start_from=5/4&count=3")

            Assert.Equal(7, friends.items.Single().id)
            Dim form = server.Form("friends.get")
            Assert.Equal("photo_50,photo_100", form("fields"))
            Assert.Equal("hints", form("order"))
            Assert.False(form.ContainsKey("list_id"))
            Assert.False(form.ContainsKey("user_id"))
            Dim news = server.Form("newsfeed.get")
            Assert.Equal("5/4", news("start_from"))
            Assert.Equal("3", news("count"))
        End Using
    End Function

    <Fact>
    Public Async Function ServiceTokenCallsSendTheServiceToken() As Task
        Using server As New VkServer
            server.Answer("apps.get", "{""response"":{""count"":1,""items"":[{""members_count"":12}]}}")
            ' A user token is set, yet the service-token call must send the service token instead.
            ApiClient.CurrentClient.MicroVkApi.AccessToken = "user-token"

            Dim apps = Await ApiClient.CurrentClient.Apps.Get("51", useServiceToken:=True)

            Assert.Equal(12, apps.items.Single().members_count)
            Assert.Equal("YOUR_SERVICE_TOKEN", server.Form("apps.get")("access_token"))
            Assert.Equal("51", server.Form("apps.get")("app_id"))
        End Using
    End Function

    <Fact>
    Public Async Function AppsGetSendsEveryArgumentGiven() As Task
        Using server As New VkServer
            server.Answer("apps.get", "{""response"":{""count"":0,""items"":[]}}")

            ' Arrays are comma-joined, True becomes "1", and the empty first argument is simply
            ' left out.
            Await ApiClient.CurrentClient.Apps.Get("", {"51", "52"}, extended:=True, return_friends:=True, fields:={fields.photo_50})

            Dim form = server.Form("apps.get")
            Assert.Equal("51,52", form("app_ids"))
            Assert.Equal("1", form("extended"))
            Assert.Equal("1", form("return_friends"))
            Assert.Equal("photo_50", form("fields"))
        End Using
    End Function

    <Fact>
    Public Async Function TypedSearchTextAndDocumentTitleArriveAsTyped() As Task
        Using server As New VkServer
            server.Answer("audio.search", "{""response"":{""count"":0,""items"":[]}}")
            server.Answer("friends.search", "{""response"":{""count"":0,""items"":[]}}")
            server.Answer("docs.save", "{""response"":[]}")

            Await ApiClient.CurrentClient.Audio.Search("rock & roll+")
            Await ApiClient.CurrentClient.Friends.Search("Ан & Ко")
            ' "+", "&", "%" and "=" must reach the server unchanged after decoding, so the client
            ' has to percent-encode them.
            Await ApiClient.CurrentClient.Docs.Save("f", "план = 100%", "a&b")

            Assert.Equal("rock & roll+", server.Form("audio.search")("q"))
            Assert.Equal("Ан & Ко", server.Form("friends.search")("q"))
            Assert.Equal({"план = 100%", "a&b"}, {server.Form("docs.save")("title"), server.Form("docs.save")("tags")})
        End Using
    End Function

    <Fact>
    Public Async Function SessionErrorOnAppsGetKeepsTheTokenAndGivesNothing() As Task
        Using server As New VkServer
            ' Error 5 is an authorization failure; the call must return Nothing without clearing
            ' the saved token.
            server.Answer("apps.get", "{""error"":{""error_code"":5,""error_msg"":""User authorization failed""}}")
            Global.MicroVK.My.MySettings.Default.AccessToken = "saved"

            Dim apps = Await ApiClient.CurrentClient.Apps.Get("51")

            Assert.Null(apps)
            Assert.Equal("saved", Global.MicroVK.My.MySettings.Default.AccessToken)
        End Using
    End Function

    <Fact>
    Public Async Function UnreachableServerGivesNothingAndListsTheError() As Task
        Dim api = ApiClient.CurrentClient.MicroVkApi
        ' The server is created and disposed at once, so DomainApi now names a port where nothing
        ' listens.
        Using server As New VkServer
        End Using
        Dim before = NetworkManager.ErrorCollection.Count

        Dim users = Await api.GetResponse(Of user())("users.get", {{"user_ids", "1"}}, False, 2)

        Assert.Null(users)
        ' The OrElse also accepts a count of exactly 100 in place of growth.
        Assert.True(NetworkManager.ErrorCollection.Count > before OrElse NetworkManager.ErrorCollection.Count = 100)
    End Function

    <Fact>
    Public Async Function UnknownEnumNamesAndBadFieldsDoNotBreakTheReply() As Task
        Using server As New VkServer
            ' The post's type is an unknown name and the first attachment type "article" must map
            ' to none, while the photo still parses.
            server.Answer("wall.getById", "{""response"":{""items"":[{""id"":3,""owner_id"":5,""type"":""unheard_of"",""attachments"":[{""type"":""article""},{""type"":""photo"",""photo"":{""id"":1,""sizes"":[]}}]}],""profiles"":[],""groups"":[]}}")
            ' comment_id is not a number; the reply must still parse, giving 0.
            server.Answer("wall.createComment", "{""response"":{""comment_id"":""not a number""}}")

            Dim posts = Await ApiClient.CurrentClient.Wall.GetById("5_3")
            Dim comment = Await ApiClient.CurrentClient.Wall.CreateComment(5, 3, "hi")

            Dim post = posts.Single()
            Assert.Equal(3, post.id)
            Assert.Equal(AttachmentsTypes.none, post.attachments(0).type)
            Assert.Equal(AttachmentsTypes.photo, post.attachments(1).type)
            Assert.Equal(0, comment.comment_id)
        End Using
    End Function
End Class
