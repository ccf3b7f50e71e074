Imports System.IO
Imports System.Net
Imports System.Reflection
Imports MicroVK.OtherLib

''' <summary>
''' The proxy modes, the proxy services' replies and the error list. The Tor tools come from a
''' bundled folder in the temporary folder of TestDb and go into RootPath, which TestDb points
''' there too.
''' </summary>
<Collection("VkApi")>
Public Class NetworkTests
    ''' <summary>
    ''' Makes a new random subfolder named Tor under TestDb.Folder and writes an empty file for each
    ''' name given. It then points TorInstaller's private static SourcePath at that folder, so the
    ''' installer reads only this bundle. Each call gets its own folder, so a bundle from another
    ''' test is never seen. Since the files are empty, a test can depend only on their names and on
    ''' their being there.
    ''' </summary>
    Private Shared Function Bundle(ParamArray zips As String()) As String
        Dim folder = Path.Combine(TestDb.Folder, Path.GetRandomFileName(), "Tor")
        Directory.CreateDirectory(folder)
        For Each zip In zips
            File.WriteAllText(Path.Combine(folder, zip), "")
        Next
        ' The field is private and Shared, so it is set through reflection with Nothing as the
        ' target. If the field were renamed, GetField would return Nothing and SetValue would
        ' throw.
        GetType(TorInstaller).GetField("SourcePath", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, folder)
        Return folder
    End Function

    <Fact>
    Public Async Function ManualModeGivesTheSavedProxyWithItsLogin() As Task
        ' My.Settings is shared by every test, so the Finally block puts each value back to empty
        ' and the mode back to 0 (none). Mode 1 is manual, which takes the address, port and login
        ' from these settings.
        Dim settings = Global.MicroVK.My.Settings
        settings.ProxyMode = 1
        settings.ProxyAdress = "10.1.2.3"
        settings.ProxyPort = "3128"
        settings.ProxyLogin = "ivan"
        settings.ProxyPassword = "secret"
        Try
            Dim proxy = Await NetworkManager.GetWebProxy()

            ' The saved address and port become an http URI. Uri normalisation adds the trailing
            ' slash, so the expected value needs it too.
            Assert.Equal(New Uri("http://10.1.2.3:3128/"), proxy.Address)
            ' DirectCast throws if the proxy carries some other kind of credentials, which also
            ' fails the test.
            Dim credentials = DirectCast(proxy.Credentials, NetworkCredential)
            Assert.Equal("ivan", credentials.UserName)
            Assert.Equal("secret", credentials.Password)
        Finally
            settings.ProxyMode = 0
            settings.ProxyAdress = ""
            settings.ProxyPort = ""
            settings.ProxyLogin = ""
            settings.ProxyPassword = ""
        End Try
    End Function

    <Fact>
    Public Async Function TorModeInstallsTheBundledToolsAndGivesTheLocalPrivoxy() As Task
        ' The first Open sets XDG_DATA_HOME and creates the database, and that is what moves
        ' RootPath under TestDb.Folder. The assertion makes sure of this before any files are
        ' written there.
        Await TestDb.Open()
        Assert.StartsWith(TestDb.Folder, SettingSystem.RootPath)
        Bundle("tor-win32-0.4.8.zip", "privoxy-3.0.34.zip")
        Dim settings = Global.MicroVK.My.Settings
        ' Mode 2 is Tor. Clearing TorInstalled makes GetWebProxy install from the bundle instead
        ' of trusting a previous install.
        settings.ProxyMode = 2
        settings.TorInstalled = False
        Try
            Dim proxy = Await NetworkManager.GetWebProxy()

            ' In Tor mode the proxy is the local Privoxy port, not any saved address.
            Assert.Equal(New Uri("http://localhost:1356/"), proxy.Address)
            Assert.True(File.Exists(Path.Combine(SettingSystem.RootPath, "Tor", "privoxy-3.0.34.zip")))
            Assert.True(settings.TorInstalled)
            Assert.True(TorInstaller.CheckTorInstall(Path.Combine(SettingSystem.RootPath, "Tor")))
        Finally
            settings.ProxyMode = 0
            settings.TorInstalled = False
        End Try
    End Function

    <Fact>
    Public Async Function TorThatFailsToStartIsListedAndTheProxyIsKept() As Task
        Await TestDb.Open()
        Assert.StartsWith(TestDb.Folder, SettingSystem.RootPath)
        ' The bundle lacks Privoxy.
        Bundle("tor-win32-0.4.8.zip")
        ' This captures the process-wide default proxy, so the test can show that a failed Tor
        ' start leaves it as it was.
        Dim before = WebRequest.DefaultWebProxy
        ' Seeding an entry lets the test see a new error arrive at index 0, because the list puts
        ' the newest first.
        NetworkManager.AddError("earlier")
        Try
            Await NetworkManager.AutoSetupProxy(True)

            Assert.NotEqual("earlier", NetworkManager.ErrorCollection(0))
            Assert.Same(before, WebRequest.DefaultWebProxy)
        Finally
            Global.MicroVK.My.Settings.ProxyMode = 0
        End Try
    End Function

    <Fact>
    Public Async Function ProxyServicesRepliesGiveTheirProxy() As Task
        ' Only the ip, port and country of the reply show up in IpPortCountry, as "ip:port
        ' (country)".
        Dim gimme = Await New GimmeProxy().ToProxy(
            "{""supportsHttps"":true,""protocol"":""http"",""ip"":""91.211.172.104"",""port"":""8080"",""get"":true," &
            """post"":true,""user-agent"":true,""anonymityLevel"":1,""websites"":{""google"":false},""country"":""RU""," &
            """ipPort"":""91.211.172.104:8080"",""type"":""http"",""speed"":252.77,""otherProtocols"":{}}")
        ' The reply lists two proxies, and the result is built from the first entry of data.
        Dim pub = Await New PubProxy().ToProxy(
            "{""data"":[{""ipPort"":""5.6.7.8:3128"",""ip"":""5.6.7.8"",""port"":""3128"",""country"":""DE""," &
            """proxy_level"":""elite"",""type"":""http"",""speed"":""5"",""support"":{""https"":1,""referer"":1}}," &
            "{""ip"":""9.9.9.9"",""port"":""80"",""country"":""US""}],""count"":2}")

        Assert.Equal("91.211.172.104:8080 (RU)", gimme.IpPortCountry)
        Assert.Equal("5.6.7.8:3128 (DE)", pub.IpPortCountry)
    End Function

    <Fact>
    Public Sub ErrorListKeepsTheNewestHundred()
        ' This adds 101 errors to a list capped at 100. The newest is kept at index 0, so "1" is
        ' pushed out and "2" ends up last. Any entries left by other tests are pushed out as well.
        For i = 1 To 101
            NetworkManager.AddError("ошибка " & i)
        Next

        Assert.Equal(100, NetworkManager.ErrorCollection.Count)
        Assert.Equal("ошибка 101", NetworkManager.ErrorCollection.First())
        Assert.Equal("ошибка 2", NetworkManager.ErrorCollection.Last())
    End Sub
End Class
