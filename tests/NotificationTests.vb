Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Imports MicroVK.MicroVKDBTypes
Imports MicroVK.MicroVKTypes

''' <summary>The VK notification feed (notifications.get) as the notification centre loads it.</summary>
<Collection("VkApi")>
Public Class NotificationFeedTests
    <Fact>
    Public Async Function GetReadsTheFeedAndAMentionInACommentWhateverTheOrderOfItsFields() As Task
        Using server As New VkServer
            ' The first item gives type before parent. The second gives it last and has no date,
            ' owner_id or from_id. The third is a follow with no parent. Together they show that
            ' parent and feedback are parsed by type whatever order the fields come in.
            server.Answer("notifications.get", "{""response"":{""items"":[" &
                "{""type"":""mention_comments"",""date"":1500000000,""parent"":{""id"":5,""owner_id"":1,""text"":""Пост""},""feedback"":{""id"":7,""from_id"":2,""text"":""Комментарий""}}," &
                "{""parent"":{""id"":6,""text"":""Второй пост""},""feedback"":{""id"":8,""text"":""Ответ""},""type"":""mention_comments""}," &
                "{""type"":""follow"",""date"":1500000001}],""profiles"":[],""groups"":[],""last_viewed"":""1500000002""}}")

            ' An empty parameter string sends only what the client adds by itself.
            Dim items = Await ApiClient.CurrentClient.Notifications.Get("")

            Assert.Equal(3, items.Length)
            Assert.Equal("Пост", items(0).parent_post.text)
            Assert.Equal("Комментарий", items(0).feedback_comment.text)
            Assert.Equal(2, items(0).feedback_comment.from_id)
            Assert.Equal("Второй пост", items(1).parent_post.text)
            Assert.Equal("Ответ", items(1).feedback_comment.text)
            Assert.Equal(MicroVK.ApiTypes.NotificationType.follow, items(2).type)
            ' A follow item leaves parent_post as Nothing, not an empty post.
            Assert.Null(items(2).parent_post)
        End Using
    End Function

    <Fact>
    Public Async Function GetSendsTheParametersGiven() As Task
        Using server As New VkServer
            server.Answer("notifications.get", "{""response"":{""items"":[]}}")

            ' Parameters are passed as one query-style string. Form then splits the last request's
            ' body back into name and value pairs.
            Await ApiClient.CurrentClient.Notifications.Get("filters=mentions&count=5")

            Dim form = server.Form("notifications.get")
            Assert.Equal("mentions", form("filters"))
            Assert.Equal("5", form("count"))
        End Using
    End Function
End Class

''' <summary>The history of pop-ups that the notification centre shows from the database.</summary>
<Collection("Db")>
Public Class NotificationHistoryTests
    <Fact>
    Public Async Function EachPopUpBecomesAHistoryRowWithTheSenderName() As Task
        Await TestDb.Open()
        ' Only 4101 is put in the user cache, while 4102 is left out on purpose to reach the
        ' unknown-sender case.
        UserManager.Add(New user With {.id = 4101, .first_name = "Анна", .last_name = "Смирнова"})
        ' The date uses the form hh:mm:ss, two spaces, then dd.MM.yy. The stamped date in the next
        ' test is checked against the same shape.
        Dim shown = {
            New NotificationModel With {.type = 4, .user_id = 4101, .text = "Привет", .tag = "user_id=4101", .date = "12:00:00  01.02.20"},
            New NotificationModel With {.type = 62, .user_id = 4102, .chat_id = 9}}

        ' ConvertAll looks up each sender's name in the user cache while building the rows.
        Await MicroVKDB.Client.InsertAllAsync(NotificationDB.ConvertAll(shown))

        ' The Db collection shares one database that keeps its rows between tests, so the query
        ' filters by these user ids. Ordering by Id gives the rows in the order they were
        ' inserted.
        Dim rows = Await MicroVKDB.Client.Table(Of NotificationDB)().Where(Function(r) r.UserId = 4101 Or r.UserId = 4102).OrderBy(Function(r) r.Id).ToListAsync()
        Assert.Equal(2, rows.Count)
        Assert.Equal({4, 62}, rows.Select(Function(r) r.Type))
        Assert.Equal("Анна Смирнова", rows(0).from_name)
        Assert.Equal("Привет", rows(0).Text)
        Assert.Equal("user_id=4101", rows(0).Tag)
        Assert.Equal("12:00:00  01.02.20", rows(0).Date)
        ' A sender not in the cache is kept under the unknown label.
        Assert.Equal(Global.MicroVK.My.Resources.unknown, rows(1).from_name)
        Assert.Equal(9, rows(1).ChatId)
    End Function

    <Fact>
    Public Async Function APopUpBatchIsStoredWithItsTimeEvenWhileDoNotDisturbHolds() As Task
        Await TestDb.Open()
        ' Do-not-disturb is turned on, but the batch must still be stored.
        NotificationsManager.IsBellOff = True
        ' ShowNotify returns before the row is written, so the loop polls up to 100 times with 50
        ' ms between tries, about 5 seconds in all.
        NotificationsManager.ShowNotify(New List(Of NotificationModel) From {New NotificationModel With {.type = 4, .user_id = 4103, .text = "Тихо"}})

        Dim rows As List(Of NotificationDB) = Nothing
        For i = 1 To 100
            rows = Await MicroVKDB.Client.Table(Of NotificationDB)().Where(Function(r) r.UserId = 4103).ToListAsync()
            If rows.Any() Then Exit For
            Await Task.Delay(50)
        Next
        ' The bell is switched back on before the assertions, so a failed assertion cannot leave
        ' it off for later tests.
        NotificationsManager.IsBellOff = False

        Assert.Equal("Тихо", rows.Single().Text)
        ' The model had no date, so storing it stamps the current time in the history format.
        Assert.Matches("^\d\d:\d\d:\d\d  \d\d\.\d\d\.\d\d$", rows.Single().Date)
    End Function
End Class

''' <summary>The pop-ups on screen.</summary>
Public Class PopUpListTests
    <Fact>
    Public Sub RemovingOneTypeLeavesThePopUpsOfAnother()
        ' VisibleNotifications is a shared list, so the test removes its pop-up again at the end.
        Dim message As New WPFGrowlNotification.GrowlNotification With {.Type = MicroVK.MicroVKTypes.NotificationType.MessageAdd}
        NotificationsManager.VisibleNotifications.Add(message)

        NotificationsManager.RemoveByType(MicroVK.MicroVKTypes.NotificationType.LoadFriendsCount)

        Assert.Contains(message, NotificationsManager.VisibleNotifications)
        NotificationsManager.VisibleNotifications.Remove(message)
    End Sub
End Class

''' <summary>The settings each pop-up type is read by, and its label.</summary>
Public Class NotificationTypeTests
    <Fact>
    Public Sub EachPopUpTypeHasItsOnSwitchColourAndLabel()
        ' The settings are loaded by the first read; NotificationsManager reads them by name.
        Dim unused = Global.MicroVK.My.MySettings.Default.OnlyFavorite
        Dim label As New Converter.NotificationTypeToString
        ' For every type n, Notification<n> must default to on and NColor<n> must exist.
        For Each t As Integer In [Enum].GetValues(GetType(MicroVK.MicroVKTypes.NotificationType))
            Assert.True(CBool(Global.MicroVK.My.MySettings.Default.PropertyValues("Notification" & t).PropertyValue), "Notification" & t)
            Assert.NotNull(Global.MicroVK.My.MySettings.Default.PropertyValues("NColor" & t))
            ' Type 40, a new message in a group chat, has no label of its own.
            If t <> 40 Then Assert.NotEqual(Global.MicroVK.My.Resources.unknown, label.Convert(t, GetType(String), Nothing, Nothing))
        Next
        Assert.Equal(Global.MicroVK.My.Resources.NotifycationConvert3, label.Convert(3, GetType(String), Nothing, Nothing))
        Assert.Equal(Global.MicroVK.My.Resources.SendSuccessfully, label.Convert(41, GetType(String), Nothing, Nothing))
        ' 0 is not one of the enum's values, so it falls through to the unknown label.
        Assert.Equal(Global.MicroVK.My.Resources.unknown, label.Convert(0, GetType(String), Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub TheOtherTypeIsColouredByABrushAsTheRestAre()
        Dim unused = Global.MicroVK.My.MySettings.Default.OnlyFavorite
        Dim colour As New Converter.TypeToColor
        ' Type 0 has no colour of its own, and it must still come back as the same kind of object
        ' as type 3.
        Assert.Equal(colour.Convert(3, GetType(Object), Nothing, Nothing).GetType(), colour.Convert(0, GetType(Object), Nothing, Nothing).GetType())
    End Sub
End Class
