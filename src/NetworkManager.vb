' Records network errors for display and sets the process-wide default web proxy. The source is a
' fixed address, a generated proxy, or a locally started Tor with Privoxy. The ProxyMode setting
' chooses the path: InitProxy(proxy) and InitTor set the mode, then share InitProxy(), which
' builds the proxy through GetWebProxy and installs it as WebRequest.DefaultWebProxy. The running
' Tor instance is kept in a shared field, so starting again stops the previous one first.
' CheckInternet probes a fixed endpoint to report connectivity.
Imports System.Collections.ObjectModel
Imports System.Net
Imports System.Windows
Imports Knapcode.TorSharp

Public Class NetworkManager
    ''' <summary>
    ''' While this is unset, errors are only stored in the list and nothing is shown.
    ''' </summary>
    Friend Shared NetControl As NetControl
    Friend Shared ErrorCollection As ObservableCollection(Of String) = New ObservableCollection(Of String)
    Public Shared TorInit As Boolean

    Public Shared Sub AddError(message As String)
        ' The newest error goes first, and the list is capped at 100, so the 101st insert drops
        ' the oldest entry from the end.
        ErrorCollection.Insert(0, message)
        If ErrorCollection.Count > 100 Then ErrorCollection.RemoveAt(ErrorCollection.Count - 1)
        ' The property changes are queued on the control's dispatcher, and the tooltip keeps only
        ' the latest message.
        If NetControl IsNot Nothing Then _
            NetControl.Dispatcher.BeginInvoke(
                New Action(Sub()
                               NetControl.ToolTip = message
                               NetControl.Visibility = Visibility.Visible
                           End Sub))
    End Sub

    Public Shared Sub AddError(ex As Exception)
        ' Joins up to three levels of messages with ". ", for example "A. B. C"; deeper inner
        ' exceptions are ignored, and a Nothing exception gives Nothing text.
        Dim text = ex?.Message
        If ex?.InnerException IsNot Nothing Then
            text &= ". " & ex.InnerException.Message
            If ex.InnerException.InnerException IsNot Nothing Then text &= ". " & ex.InnerException.InnerException.Message
        End If
        Call AddError(text)
    End Sub

    Public Shared Sub AddError(ex As WebException)
        ' The cast routes the call to the Exception overload; without it, overload resolution
        ' would pick this WebException overload again and recurse.
        Call AddError(CType(ex, Exception))
    End Sub

    Public Shared Function AutoSetupProxy(force As Boolean) As Task
        Dim proxyGenerator As ProxyGenerator = New TorProxy()
        Return proxyGenerator.UpdateProxy(force)
    End Function

    Public Shared Sub InitProxy(proxy As Proxy)
        ' Mode 1 uses the given address with empty credentials, which the Case Else branch of
        ' GetWebProxy then applies.
        My.Settings.ProxyMode = 1
        My.Settings.ProxyAdress = proxy.ip
        My.Settings.ProxyPort = proxy.port.ToString
        My.Settings.ProxyLogin = ""
        My.Settings.ProxyPassword = ""
        ' The returned task is not awaited, so this method returns while proxy setup is still
        ' running.
        Call InitProxy()
    End Sub

    Public Shared Function InitTor() As Task
        My.Settings.ProxyMode = 2
        Return InitProxy()
    End Function

    Public Shared Sub StopTor()
        _torSharpProxy?.Stop()
    End Sub

    Public Shared Async Function InitProxy() As Task
        ' Mode 0 leaves the current default proxy untouched.
        If My.Settings.ProxyMode > 0 Then
            Try
                Dim webProxy = Await GetWebProxy()
                WebRequest.DefaultWebProxy = webProxy
            Catch ex As Exception
                ' A proxy or Tor that fails to start goes into the error list.
                AddError(ex)
                MetricaManager.ReportError(ex)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Replaced on every mode 2 call to GetWebProxy.
    ''' </summary>
    Private Shared _torSharpProxy As TorSharpProxy

    Public Shared Async Function GetWebProxy() As Task(Of WebProxy)
        Select Case My.Settings.ProxyMode
            Case 2
                Dim torSharpSettings = New TorSharpSettings With {
                    .ZippedToolsDirectory = IO.Path.Combine(OtherLib.SettingSystem.RootPath, "Tor"),
                    .ExtractedToolsDirectory = IO.Path.Combine(OtherLib.SettingSystem.RootPath, "Tor")
                }
                torSharpSettings.PrivoxySettings = New TorSharpPrivoxySettings With {
                    .Port = 1356
                }
                torSharpSettings.TorSettings = New TorSharpTorSettings With {
                    .SocksPort = 1338,
                    .ControlPort = 1339,
                    .ControlPassword = "microvk"
                }
                torSharpSettings.ToolRunnerType = ToolRunnerType.Simple
                ' The zipped and extracted tools share one folder, and installation runs on a
                ' thread-pool thread only when the install check fails.
                If Not TorInstaller.CheckTorInstall(torSharpSettings.ZippedToolsDirectory) Then Await Task.Run(Sub() TorInstaller.Install(torSharpSettings.ZippedToolsDirectory))
                ' The ports are fixed, so an earlier instance is stopped before a new one is
                ' created.
                StopTor()
                _torSharpProxy = New TorSharpProxy(torSharpSettings)
                Await _torSharpProxy.ConfigureAndStartAsync()
                ' Requests go to Privoxy's HTTP port, which forwards them to Tor's SOCKS port.
                Return New WebProxy("http://localhost:" & torSharpSettings.PrivoxySettings.Port)

            Case Else
                Dim webProxy = New WebProxy($"http://{My.Settings.ProxyAdress}:{My.Settings.ProxyPort}") With {
                    .UseDefaultCredentials = False
                }
                webProxy.Credentials = New NetworkCredential With {.Password = My.Settings.ProxyPassword, .UserName = My.Settings.ProxyLogin}
                Return webProxy
        End Select
    End Function

    Public Shared Async Function CheckInternet() As Task(Of Boolean)
        Try
            Using wc As MyWebClient = New MyWebClient(5)
                ' Any successful open counts as online, and the stream content is never read.
                Using stream = Await wc.OpenReadTaskAsync("http://clients3.google.com/generate_204")
                    Return True
                End Using
            End Using
        Catch ex As WebException
            Dim response = TryCast(ex.Response, HttpWebResponse)
            ' A 404 reply still shows that a server was reached, so it counts as connected. Other
            ' web errors are reported but not added to the error list.
            If response IsNot Nothing AndAlso response.StatusCode = HttpStatusCode.NotFound Then Return True
            MetricaManager.ReportError(ex)
            Return False
        Catch ex As Exception
            AddError(ex)
            MetricaManager.ReportError(ex)
            Return False
        End Try
    End Function

End Class
