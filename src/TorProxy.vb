' Supplies a local proxy through Tor using the TorSharp library instead of a web listing.
' UpdateProxy sets the proxy mode setting to 2 and returns NetworkManager.InitTor().
' GetRandomProxyAsync starts Tor with Privoxy and returns a Proxy that points at the local Privoxy
' port.
Imports Knapcode.TorSharp

Public Class TorProxy
    Inherits ProxyGenerator
    Public Overrides Property Url As String = "https://www.torproject.org/"

    Public Overrides Function UpdateProxy(Optional force As Boolean = False) As Task
        My.Settings.ProxyMode = 2
        Return NetworkManager.InitTor()
    End Function

    Public Overrides Function ToProxy(result As String) As Task(Of Proxy)
        Throw New NotImplementedException()
    End Function

    Public Overrides Async Function GetRandomProxyAsync() As Task(Of Proxy)
        ' The time is recorded before startup, so it is set even if Tor fails to start.
        LastProxyTime = Now
        ' Privoxy serves HTTP on 1337 and forwards to Tor's SOCKS port 1338.
        Dim config = New TorSharpSettings() With {
                .ZippedToolsDirectory = IO.Path.Combine(OtherLib.SettingSystem.RootPath, "Tor"),
                .ExtractedToolsDirectory = IO.Path.Combine(OtherLib.SettingSystem.RootPath, "TorExtracted"),
                .PrivoxySettings = New TorSharpPrivoxySettings() With {
                    .Port = 1337
                },
                .TorSettings =
                    New TorSharpTorSettings() With {
                        .SocksPort = 1338,
                        .ControlPort = 1339,
                        .ControlPassword = "foobar"
                    },
                .ToolRunnerType = ToolRunnerType.VirtualDesktop
            }

        Dim tor = New TorSharpProxy(config)
        Await tor.ConfigureAndStartAsync()
        
        Return New Proxy("http://localhost", config.PrivoxySettings.Port)
    End Function
End Class
