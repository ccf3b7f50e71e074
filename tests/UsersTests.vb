Imports MicroVK.Api.Ex.ApiClients

<Collection("VkApi")>
Public Class UsersTests
    <Fact>
    Public Async Function GetSendsIdsFieldsAndTokenAndReadsTheUsers() As Task
        Using server As New VkServer
            server.Answer("users.get", "{""response"":[{""id"":1,""first_name"":""Павел"",""last_name"":""Дуров"",""photo_50"":""https://example.org/p.jpg""}]}")
            ApiClient.CurrentClient.MicroVkApi.AccessToken = "token1"

            Dim users = Await ApiClient.CurrentClient.Users.Get("1", "photo_50")

            Assert.Equal("Павел Дуров", users.Single().full_name)
            Assert.Equal("https://example.org/p.jpg", users.Single().photo)
            Dim form = server.Form("users.get")
            Assert.Equal("1", form("user_ids"))
            Assert.Equal("photo_50", form("fields"))
            Assert.Equal("5.80", form("v"))
            Assert.Equal("token1", form("access_token"))
        End Using
    End Function
End Class
