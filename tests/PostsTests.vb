Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>Posts, comments and attachments: the requests behind comments, likes, polls and uploads.</summary>
<Collection("VkApi")>
Public Class PostsTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so the JSON setup runs before every test.
    ''' </summary>
    Public Sub New()
        MyJsonConvert.Init()
    End Sub

    <Fact>
    Public Async Function WallCommentsGoOnAfterTheLastShownWithTheirAuthors() As Task
        Using server As New VkServer
            ' The first comment is by user 10 and the second by -20, a group. The expected
            ' from_name values show that a positive id is looked up in profiles and a negative one
            ' in groups by its absolute value.
            server.Answer("wall.getComments", "{""response"":{""count"":2,""items"":[" &
                "{""id"":43,""from_id"":10,""text"":""да"",""likes"":{""count"":1,""user_likes"":1}}," &
                "{""id"":44,""from_id"":-20,""text"":""нет""}]," &
                """profiles"":[{""id"":10,""first_name"":""Анна"",""last_name"":""Ли""}],""groups"":[{""id"":20,""name"":""Клуб""}]}}")

            ' The first call is read right away, because Form returns only the latest request to a
            ' method.
            Await ApiClient.CurrentClient.Wall.GetComments("-5", "7")
            Dim first = server.Form("wall.getComments")
            Dim comments = Await ApiClient.CurrentClient.Wall.GetComments("-5", "7", 1, 42, 50)

            ' When no paging arguments are given, offset and start_comment_id are left out of the
            ' request altogether.
            Assert.False(first.ContainsKey("offset"))
            Assert.False(first.ContainsKey("start_comment_id"))
            Dim form = server.Form("wall.getComments")
            Assert.Equal("-5", form("owner_id"))
            Assert.Equal("7", form("post_id"))
            Assert.Equal("1", form("offset"))
            Assert.Equal("42", form("start_comment_id"))
            Assert.Equal("50", form("count"))
            ' need_likes=1 is sent even though the caller did not ask for it, so likes come back
            ' with every page.
            Assert.Equal("1", form("need_likes"))
            Assert.Equal({"Анна Ли", "Клуб"}, comments.Select(Function(c) c.from_name))
            ' user_likes comes back as 1 in the reply and is read as True.
            Assert.True(comments(0).likes.user_likes)
        End Using
    End Function

    <Fact>
    Public Async Function PhotoCommentsPageOnFromThoseShownAndBringTheirLikes() As Task
        Using server As New VkServer
            ' The total is 21 but only one item comes back, as it would for a page starting at
            ' offset 20.
            server.Answer("photos.getComments", "{""response"":{""count"":21,""items"":[{""id"":5,""from_id"":10,""likes"":{""count"":3}}],""profiles"":[]}}")

            Dim comments = Await ApiClient.CurrentClient.Photos.GetComments("8", "9", 20)

            Dim form = server.Form("photos.getComments")
            Assert.Equal("8", form("owner_id"))
            Assert.Equal("9", form("photo_id"))
            Assert.Equal("20", form("offset"))
            Assert.Equal("1", form("need_likes"))
            Assert.Equal(3, comments.Single().likes.count)
        End Using
    End Function

    <Fact>
    Public Async Function CommentsOfARequestWithNoResponseAreNothing() As Task
        Using server As New VkServer
            ' A reply with neither a response nor an error makes both calls return Nothing rather
            ' than an empty array.
            server.Answer("wall.getComments", "{}")
            server.Answer("photos.getComments", "{}")

            Assert.Null(Await ApiClient.CurrentClient.Wall.GetComments("-5", "7"))
            Assert.Null(Await ApiClient.CurrentClient.Photos.GetComments("8", "9"))
        End Using
    End Function

    <Fact>
    Public Async Function LikeToggleAddsThenTakesBackOnTheOwnerGiven() As Task
        Using server As New VkServer
            server.Answer("likes.add", "{""response"":{""likes"":3}}")
            server.Answer("likes.delete", "{""response"":{""likes"":2}}")
            ' user_likes starts False, so the first toggle calls likes.add. The count is then
            ' replaced by the server's 3 and user_likes becomes True.
            Dim likes As New likes With {.count = 2}

            Await ApiClient.CurrentClient.Likes.LikeToggle(likes, LikeTypes.photo_comment, -5, 44)

            Assert.True(likes.user_likes)
            Assert.Equal(3, likes.count)
            Dim add = server.Form("likes.add")
            Assert.Equal("photo_comment", add("type"))
            Assert.Equal("-5", add("owner_id"))
            Assert.Equal("44", add("item_id"))

            ' Now that user_likes is True, this toggle calls likes.delete, and the count becomes
            ' the reply's 2.
            Await ApiClient.CurrentClient.Likes.LikeToggle(likes, LikeTypes.comment, -5, 44)

            Assert.False(likes.user_likes)
            Assert.Equal(2, likes.count)
            Assert.Equal("-5", server.Form("likes.delete")("owner_id"))
        End Using
    End Function

    <Fact>
    Public Async Function ALikeTheServerDidNotCountChangesNothing() As Task
        Using server As New VkServer
            ' A reply of 0 likes means the like was not counted, so count stays 2 and user_likes
            ' stays False.
            server.Answer("likes.add", "{""response"":{""likes"":0}}")
            Dim likes As New likes With {.count = 2}

            Await ApiClient.CurrentClient.Likes.LikeToggle(likes, LikeTypes.post, 5, 7)

            Assert.False(likes.user_likes)
            Assert.Equal(2, likes.count)
        End Using
    End Function

    <Fact>
    Public Async Function PollVoteAndItsWithdrawalNameThePollAndTheAnswer() As Task
        Using server As New VkServer
            server.Answer("polls.addVote", "{""response"":1}")
            server.Answer("polls.deleteVote", "{""response"":0}")

            Assert.Equal(1, Await ApiClient.CurrentClient.Polls.AddVote(-30, 12, 4))
            ' An owner of 0 is left out of the form entirely, not sent as "0".
            Assert.Equal(0, Await ApiClient.CurrentClient.Polls.DeleteVote(0, 12, 4))

            Dim vote = server.Form("polls.addVote")
            Assert.Equal("-30", vote("owner_id"))
            Assert.Equal("12", vote("poll_id"))
            Assert.Equal("4", vote("answer_id"))
            Dim withdrawal = server.Form("polls.deleteVote")
            Assert.False(withdrawal.ContainsKey("owner_id"))
            Assert.Equal("4", withdrawal("answer_id"))
        End Using
    End Function

    <Fact>
    Public Async Function ABoardPollVoteSaysItIsOnABoard() As Task
        Using server As New VkServer
            server.Answer("polls.addVote", "{""response"":1}")

            ' The fourth argument set to True adds is_board=1.
            Await ApiClient.CurrentClient.Polls.AddVote(-30, 13, 5, True)

            Assert.Equal("1", server.Form("polls.addVote")("is_board"))
        End Using
    End Function

    <Fact>
    Public Async Function AnUploadedPhotoAndDocumentAreSavedFromTheUploadReply() As Task
        Using server As New VkServer
            server.Answer("photos.getWallUploadServer", "{""response"":{""upload_url"":""http://127.0.0.1/up""}}")
            server.Answer("photos.saveWallPhoto", "{""response"":[{""id"":345,""owner_id"":12}]}")
            server.Answer("docs.save", "{""response"":[{""id"":6,""owner_id"":12,""title"":""отчёт""}]}")

            Dim uploadServer = Await ApiClient.CurrentClient.Photos.GetWallUploadServer()
            ' The photo field of the upload reply is itself a JSON string, kept escaped inside
            ' this JSON.
            Dim reply = Await MyJsonConvert.DeserializeObjectAsync(Of ResponseUploadServer)("{""server"":""77"",""photo"":""[{\""p\"":1}]"",""hash"":""h1""}")
            Dim photos = Await ApiClient.CurrentClient.Photos.SaveWallPhoto(reply, "")
            ' The value holds & and =, so it must be URL-encoded as the file parameter. Form
            ' decodes it back whole only if it was.
            Dim docs = Await ApiClient.CurrentClient.Docs.Save("f=1&x")

            Assert.Equal("http://127.0.0.1/up", uploadServer.upload_url)
            Dim save = server.Form("photos.saveWallPhoto")
            Assert.Equal("77", save("server"))
            Assert.Equal("[{""p"":1}]", save("photo"))
            Assert.Equal("h1", save("hash"))
            Assert.Equal(345, photos.Single().id)
            Assert.Equal("f=1&x", server.Form("docs.save")("file"))
            Assert.Equal("отчёт", docs.Single().title)
        End Using
    End Function

    <Fact>
    Public Sub EachThumbnailIsItsOwnAttachmentsPicture()
        ' Each type takes its picture from a different place: the photo's "m" size, the wider of
        ' the sticker's two images (128 over 64), and the gift's 256 thumbnail over its 96 one.
        Dim photo As New attachment With {.type = AttachmentsTypes.photo,
            .photo = New photo With {.sizes = {New vk_image_with_type With {.type = "m", .url = "m.jpg"}}}}
        Dim sticker As New attachment With {.type = AttachmentsTypes.sticker,
            .sticker = New sticker With {.images = {New vk_image With {.width = 64, .url = "64.png"}, New vk_image With {.width = 128, .url = "128.png"}}}}
        Dim gift As New attachment With {.type = AttachmentsTypes.gift, .gift = New gift With {.thumb_96 = "96.jpg", .thumb_256 = "256.jpg"}}

        Dim message As New message With {.attachments = New List(Of attachment) From {photo, sticker, gift}}

        Assert.Equal("m.jpg", photo.optimized_preview)
        Assert.Equal("128.png", sticker.optimized_preview)
        Assert.Equal("256.jpg", gift.optimized_preview)
    End Sub
End Class
