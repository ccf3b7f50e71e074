Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' A GitHub API server for the tests on 127.0.0.1: every request is answered with the test's
''' JSON, and the paths asked for are kept.
''' </summary>
Public Class GitHubServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener
    Private ReadOnly _json As String
    Public ReadOnly Paths As New List(Of String)
    Public ReadOnly Url As Uri

    Public Sub New(json As String)
        _json = json
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = New Uri($"http://127.0.0.1:{CType(probe.LocalEndpoint, IPEndPoint).Port}/")
        probe.Stop()
        _listener.Prefixes.Add(Url.ToString())
        _listener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch
                Return
            End Try
            SyncLock Paths
                Paths.Add(context.Request.Url.AbsolutePath)
            End SyncLock
            Dim bytes = Encoding.UTF8.GetBytes(_json)
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
