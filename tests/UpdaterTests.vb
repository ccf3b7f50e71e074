Imports MicroVK.Updater

Public Class UpdaterTests
    ''' <summary>The releases newest first, as GitHub lists them: the installer beside an archive.</summary>
    Private Shared Function Releases(tag As String) As String
        Return "[{""tag_name"":""" & tag & """,""body"":""Исправлены ошибки"",""assets"":[" &
            "{""name"":""MicroVK.zip"",""size"":10,""browser_download_url"":""http://127.0.0.1/MicroVK.zip""}," &
            "{""name"":""MicroVK-setup.exe"",""size"":1572864,""browser_download_url"":""http://127.0.0.1/MicroVK-setup.exe""}]}," &
            "{""tag_name"":""0.1"",""body"":"""",""assets"":[]}]"
    End Function

    <Fact>
    Public Async Function InnoSetupCheckOffersTheNewestReleaseAndItsInstaller() As Task
        Using server As New GitHubServer(Releases("99.1.0"))
            InnoSetup.BaseAddress = server.Url
            Dim updater As New InnoSetup

            Await updater.Check(False)

            Assert.EndsWith("/repos/Telvorio/MicroVK/releases", server.Paths.Single())
            Assert.True(updater.UpdateInfo.UpdateAvailable)
            Assert.Equal(New Version(99, 1, 0), updater.UpdateInfo.RemoteAppVersion)
            Assert.Equal("MicroVK-setup.exe", updater.UpdateInfo.exeFile.Name)
            Assert.Equal(1572864, updater.UpdateInfo.UpdateSizeBytes)
            Assert.Equal("Исправлены ошибки", updater.UpdateInfo.UpdateInfoText)
        End Using
    End Function

    <Fact>
    Public Async Function InnoSetupReleaseOfTheInstalledVersionIsNotOffered() As Task
        Using server As New GitHubServer(Releases(DeploymentManager.RawVersion.ToString()))
            InnoSetup.BaseAddress = server.Url
            Dim updater As New InnoSetup

            Await updater.Check(False)

            Assert.False(updater.UpdateInfo.UpdateAvailable)
            Assert.Equal(DeploymentManager.RawVersion.ToString(), updater.UpdateInfo.LocalAppVersion)
        End Using
    End Function
End Class
