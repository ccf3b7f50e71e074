Imports MicroVK.Updater

<Collection("VkApi")>
Public Class UpdaterTests
    ' Octokit reaches a server other than api.github.com under api/v3, as a GitHub Enterprise.
    Private Const ReleasesPath = "/api/v3/repos/Telvorio/MicroVK/releases"

    ''' <summary>The releases newest first, as GitHub lists them: the installer beside an archive.</summary>
    Private Shared Function Releases(tag As String) As String
        ' The first release has the zip listed before the installer, so the check has to pick the
        ' exe by what it is, not by position. The older release has no assets.
        Return "[{""tag_name"":""" & tag & """,""body"":""Исправлены ошибки"",""assets"":[" &
            "{""name"":""MicroVK.zip"",""size"":10,""browser_download_url"":""http://127.0.0.1/MicroVK.zip""}," &
            "{""name"":""MicroVK-setup.exe"",""size"":1572864,""browser_download_url"":""http://127.0.0.1/MicroVK-setup.exe""}]}," &
            "{""tag_name"":""0.1"",""body"":"""",""assets"":[]}]"
    End Function

    <Fact>
    Public Async Function InnoSetupCheckOffersTheNewestReleaseAndItsInstaller() As Task
        Using server As New VkServer
            ' VkServer removes only "/method/" from a path, so this answer is keyed by the full
            ' releases path.
            server.Answer(ReleasesPath, Releases("99.1.0"))
            ' BaseAddress is shared and read by the updater, so it is set before the updater is
            ' created.
            InnoSetup.BaseAddress = New Uri(server.Url & "/")
            Dim updater As New InnoSetup

            Await updater.Check(False)

            ' The check makes exactly one request, and it goes to the releases path.
            Assert.Equal(ReleasesPath, server.Requests.Single().Key)
            Assert.True(updater.UpdateInfo.UpdateAvailable)
            ' The tag is parsed into a Version, and since it is higher than the installed one the
            ' update is offered.
            Assert.Equal(New Version(99, 1, 0), updater.UpdateInfo.RemoteAppVersion)
            Assert.Equal("MicroVK-setup.exe", updater.UpdateInfo.exeFile.Name)
            ' The size comes from the installer asset, not from the zip listed first.
            Assert.Equal(1572864, updater.UpdateInfo.UpdateSizeBytes)
            Assert.Equal("Исправлены ошибки", updater.UpdateInfo.UpdateInfoText)
        End Using
    End Function

    <Fact>
    Public Async Function InnoSetupReleaseOfTheInstalledVersionIsNotOffered() As Task
        Using server As New VkServer
            ' A tag equal to the installed version is not newer, so nothing is offered, and
            ' LocalAppVersion reports that version.
            server.Answer(ReleasesPath, Releases(DeploymentManager.RawVersion.ToString()))
            InnoSetup.BaseAddress = New Uri(server.Url & "/")
            Dim updater As New InnoSetup

            Await updater.Check(False)

            Assert.False(updater.UpdateInfo.UpdateAvailable)
            Assert.Equal(DeploymentManager.RawVersion.ToString(), updater.UpdateInfo.LocalAppVersion)
        End Using
    End Function
End Class
