Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>Friend lists, the friend picker's search and the user page's profile, through the VK API.</summary>
<Collection("VkApi")>
Public Class FriendsTests
    <Fact>
    Public Async Function ListEditSendsTheNameAsTypedAndTheAddedAndDeletedIds() As Task
        Using server As New VkServer
            server.Answer("friends.editList", "{""response"":1}")

            Await ApiClient.CurrentClient.Friends.EditList("Семья & друзья+", 7, New List(Of Integer) From {3}, New List(Of Integer) From {1, 2})

            Dim form = server.Form("friends.editList")
            Assert.Equal("Семья & друзья+", form("name"))
            Assert.Equal("7", form("list_id"))
            Assert.Equal("3", form("add_user_ids"))
            Assert.Equal("1,2", form("delete_user_ids"))
        End Using
    End Function

    <Fact>
    Public Async Function PickerSearchAsksFriendsAndMutualFriendsAndReadsTheProfiles() As Task
        Using server As New VkServer
            server.Answer("search.getHints", "{""response"":{""count"":2,""items"":[" &
                "{""type"":""profile"",""profile"":{""id"":5,""first_name"":""Павел"",""last_name"":""Дуров"",""photo_50"":""p.jpg""}}," &
                "{""type"":""group"",""group"":{""id"":9,""name"":""Клуб""}}]}}")

            Dim hints = (Await ApiClient.CurrentClient.Search.GetHints("Пав & Ко", "1", {GetHintsFilters.friends, GetHintsFilters.mutual_friends}, 50, Nothing)).ToList()

            ' The picker keeps the hints with a profile as its rows.
            Dim person = hints.Single(Function(h) h.profile IsNot Nothing).profile
            Assert.Equal({5, "Павел Дуров", "p.jpg"}, New Object() {person.id, person.full_name, person.photo_50})
            Assert.Equal(-9, hints.Single(Function(h) h.profile Is Nothing).id)
            Dim form = server.Form("search.getHints")
            Assert.Equal("Пав & Ко", form("q"))
            Assert.Equal("friends,mutual_friends", form("filters"))
            Assert.Equal("50", form("limit"))
        End Using
    End Function

    <Fact>
    Public Async Function UserPageReadsTheProfileWithItsFields() As Task
        Using server As New VkServer
            server.Answer("users.get", "{""response"":[{""id"":5,""first_name"":""Павел"",""bdate"":""10.10"",""city"":{""id"":2,""title"":""Санкт-Петербург""},""counters"":{""friends"":42}}]}")

            Dim profile = (Await ApiClient.CurrentClient.Users.Get(Of user_info)("5", "bdate,city,counters")).Single()

            Assert.Equal({"10.10", "Санкт-Петербург"}, {profile.bdate, profile.city.title})
            Assert.Equal(42, profile.counters.friends)
            Assert.Equal("bdate,city,counters", server.Form("users.get")("fields"))
        End Using
    End Function
End Class
