''' <summary>
''' https://gimmeproxy.com/api/getProxy?get=true&post=true&protocol=http
''' </summary>
Public Class GimmeProxy
    Inherits ProxyGenerator
    ''' <summary>
    ''' Stores the endpoint as an overridable property; the query string asks for HTTP proxies that
    ''' support GET and POST.
    ''' </summary>
    Public Overrides Property Url As String =
            "https://gimmeproxy.com/api/getProxy?get=true&post=true&protocol=http"


    ''' <summary>
    ''' Deserializes the response text as GimmeProxyData and builds a Proxy from its ip, port and
    ''' country alone.
    ''' </summary>
    Public Overrides Async Function ToProxy(result As String) As Task(Of Proxy)
        Dim data = Await MyJsonConvert.DeserializeObjectAsync(Of GimmeProxyData)(result)
        Return New Proxy(data.ip, data.port, data.country)
    End Function
End Class
