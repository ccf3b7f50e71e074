Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex
Imports MicroVK.ApiTypes

''' <summary>The rules the API results are shaped by: photo copies, peer ids, names and attachment groups.</summary>
Public Class ApiTypesTests
    ''' <summary>
    ''' The url is set to the type letter, so each assertion reads back which copy GetUrlFromSize
    ''' picked.
    ''' </summary>
    Private Shared Function Copy(type As String, width As Integer, height As Integer) As vk_image_with_type
        Return New vk_image_with_type With {.type = type, .width = width, .height = height, .url = type}
    End Function

    <Fact>
    Public Sub PhotoCopyIsTheSmallestThatCoversTheRoom()
        Dim photo As New photo With {.sizes = {Copy("x", 604, 403), Copy("s", 75, 50), Copy("q", 320, 320), Copy("y", 807, 538), Copy("m", 0, 0)}}

        ' A 700x400 room is wider than x at 604, so the next copy up, y at 807x538, is expected.
        Assert.Equal("y", photo.GetUrlFromSize(New System.Windows.Size(700, 400)))
        ' Under 150 high only the height counts: 300x100 needs a side of 100, and m stands for 130.
        Assert.Equal("m", photo.GetUrlFromSize(New System.Windows.Size(300, 100)))
        ' A room larger than every copy expects the largest, y, not an empty result.
        Assert.Equal("y", photo.GetUrlFromSize(New System.Windows.Size(2000, 2000)))
        ' A photo with no sizes expects an empty string.
        Assert.Equal("", New photo().GetUrlFromSize(New System.Windows.Size(10, 10)))
    End Sub

    <Fact>
    Public Sub PeerIdsOfUsersAndChats()
        ' Chat 5 expects 2000000000 + 5; with chat id 0 the user id 7 is the peer id.
        Assert.Equal(2000000005, ApiHelper.GetPeerId(7, 5))
        Assert.Equal(7, ApiHelper.GetPeerId(7, 0))
        Assert.Equal(5, ApiHelper.PeerIdToChatId(2000000005))
        ' A chat peer id gives user id 0, and a negative peer id keeps its sign in the user_id
        ' fragment.
        Assert.Equal(0, ApiHelper.PeerIdToUserId(2000000005))
        Assert.Equal("user_id=-3", ApiHelper.PeerIdToFragment(-3))
    End Sub

    <Fact>
    Public Sub WallPostsGetAuthorNamesAndEveryRepostIsMarked()
        ' A source id of -20 stands for group 20, while 10 is the user with id 10.
        Dim repostA As New wall_post With {.source_id = -20}
        Dim repostB As New wall_post With {.source_id = 10}
        Dim posts As New List(Of wall_post) From {New wall_post With {.source_id = 10, .copy_history = {repostA, repostB}}}

        ApiHelper.ProcessingWallPosts(posts, {New user With {.id = 10, .first_name = "Анна", .last_name = "Ли"}}, {New group With {.id = 20, .name = "Клуб"}})

        Assert.Equal("Анна Ли", posts(0).source_name)
        Assert.Equal("Клуб", repostA.source_name)
        ' Both entries of copy_history must be marked, the second as well as the first.
        Assert.True(repostA.IsCopyHistory)
        Assert.True(repostB.IsCopyHistory)
    End Sub

    <Fact>
    Public Async Function AnAfternoonPostShowsItsTimeOnTheTwentyFourHourClock() As Task
        ' The unix time comes from a local 15:30, and the formatted date is expected to end in
        ' 15:30 rather than a 12-hour 3:30.
        Dim seconds = New DateTimeOffset(New DateTime(2020, 3, 5, 15, 30, 0, DateTimeKind.Local)).ToUnixTimeSeconds()

        Dim post = Await MyJsonConvert.DeserializeObjectAsync(Of wall_post)("{""id"":3,""date"":" & seconds & ",""text"":""пост""}")

        Assert.EndsWith(" 15:30", post.date)
    End Function

    <Fact>
    Public Sub CommentsOfCommunitiesTakeTheCommunityName()
        ' A from_id of -20 expects group 20's name in both name fields; the user comment fills
        ' from_first_name instead.
        Dim fromGroup As New comment With {.from_id = -20, .reply_to_user = -20}
        Dim fromUser As New comment With {.from_id = 10, .reply_to_user = 10}

        ApiHelper.ProcessingComments({fromGroup, fromUser}, {New user With {.id = 10, .first_name = "Анна", .last_name = "Ли"}}, {New group With {.id = 20, .name = "Клуб"}})

        Assert.Equal("Клуб", fromGroup.from_name)
        Assert.Equal("Клуб", fromGroup.reply_to_user_name)
        Assert.Equal("Анна", fromUser.from_first_name)
    End Sub

    <Fact>
    Public Sub AttachmentsSplitIntoTopAndBottom()
        Dim gif As New attachment With {.type = AttachmentsTypes.doc, .doc = New doc With {.type = DocTypes.gif}}
        Dim text As New attachment With {.type = AttachmentsTypes.doc, .doc = New doc With {.type = DocTypes.text}}
        Dim repost As New attachment With {.type = AttachmentsTypes.wall, .wall = New wall_post}
        Dim link As New attachment With {.type = AttachmentsTypes.link}
        Dim message As New message With {.attachments = New List(Of attachment) From {gif, text, repost, link}}

        ' The gif document and the repost go to the top, the text document and the link to the
        ' bottom, each keeping its order.
        Assert.Equal({gif, repost}, message.TopAttachment)
        Assert.Equal({text, link}, message.BottomAttachment)
    End Sub
End Class
