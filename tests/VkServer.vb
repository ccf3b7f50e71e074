Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' A VK API server for the tests on 127.0.0.1 (also standing for the GitHub releases endpoint):
''' each method or path answers with the JSON the test gives,
''' and every request's method and form body are kept for the test to read.
''' </summary>
Public Class VkServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener
    Private ReadOnly _answers As New Dictionary(Of String, String)
    Public ReadOnly Requests As New List(Of KeyValuePair(Of String, String))
    Public ReadOnly Url As String

    Public Sub New()
        Dim port = FreePort()
        Url = $"http://127.0.0.1:{port}"
        _listener.Prefixes.Add(Url & "/")
        _listener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
        Api.Ex.ApiClients.ApiClient.CurrentClient.MicroVkApi.DomainApi = Url
    End Sub

    ''' <summary>The reply to a method, e.g. Answer("users.get", "{""response"":[]}").</summary>
    Public Sub Answer(method As String, json As String)
        SyncLock _answers
            _answers(method) = json
        End SyncLock
    End Sub

    ''' <summary>The form body of the last request to the method, as name → value.</summary>
    Public Function Form(method As String) As Dictionary(Of String, String)
        SyncLock Requests
            Dim body = Requests.Last(Function(r) r.Key = method).Value
            Return body.Split("&"c).Where(Function(p) p.Contains("=")).
                Select(Function(p) p.Split({"="c}, 2)).
                GroupBy(Function(p) p(0)).ToDictionary(Function(g) g.Key, Function(g) WebUtility.UrlDecode(g.Last()(1)))
        End SyncLock
    End Function

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch
                Return
            End Try
            Dim method = context.Request.Url.AbsolutePath.Replace("/method/", "")
            Using reader As New IO.StreamReader(context.Request.InputStream, Encoding.UTF8)
                ' A GET (the long-poll server) keeps its query instead of a form body.
                Dim body = If(context.Request.HttpMethod = "GET", context.Request.Url.Query.TrimStart("?"c), reader.ReadToEnd())
                SyncLock Requests
                    Requests.Add(New KeyValuePair(Of String, String)(method, body))
                End SyncLock
            End Using
            Dim json As String = Nothing
            SyncLock _answers
                If Not _answers.TryGetValue(method, json) Then json = "{""error"":{""error_code"":3,""error_msg"":""Unknown method""}}"
            End SyncLock
            Dim bytes = Encoding.UTF8.GetBytes(json)
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Sub

    Private Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
