Imports MicroVK.Api.Ex.ApiClients

<Collection("VkApi")>
Public Class SignInTests
    <Fact>
    Public Async Function MyUserIsLoadedWithTheSavedTokenAndTheReplysUserId() As Task
        Using server As New VkServer
            server.Answer("users.get", "{""response"":[{""id"":7,""first_name"":""Анна"",""last_name"":""Петрова"",""photo_50"":""https://example.org/a.jpg""}]}")
            ' The client's token is cleared, so the request can carry only the token saved in the
            ' settings, which is checked below as access_token.
            ApiClient.CurrentClient.MicroVkApi.AccessToken = ""
            Global.MicroVK.My.Settings.AccessToken = "t7"
            Try
                ' The name is joined from first_name and last_name, and the photo is taken from
                ' photo_50.
                Await OtherApi.LoadMyUser("7")

                Assert.Equal("Анна Петрова", OtherApi.MyUser.full_name)
                Assert.Equal("https://example.org/a.jpg", OtherApi.MyUser.photo)
                Dim form = server.Form("users.get")
                Assert.Equal("7", form("user_ids"))
                Assert.Equal("t7", form("access_token"))
                Assert.Equal("5.80", form("v"))
            Finally
                Global.MicroVK.My.Settings.AccessToken = ""
                ApiClient.CurrentClient.MicroVkApi.AccessToken = ""
            End Try
        End Using
    End Function
End Class
