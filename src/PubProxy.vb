''' <summary>
''' Supplies proxies from PubProxy: ToProxy deserializes the JSON into PubProxyData and builds a
''' Proxy from the first entry of its data array only.
''' </summary>
Public Class PubProxy
    Inherits ProxyGenerator
    Public Overrides Property Url As String =
          "http://pubproxy.com/api/proxy?format=json&type=http&post=true&last_check=60"


    Public Overrides Async Function ToProxy(result As String) As Task(Of Proxy)
        Dim data = Await MyJsonConvert.DeserializeObjectAsync(Of PubProxyData)(result)
        Dim datum = data?.data.FirstOrDefault()
        Return New Proxy(datum.ip, datum.port, datum.country)
    End Function

End Class
