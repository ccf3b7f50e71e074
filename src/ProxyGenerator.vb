' Base for sources that download a proxy description from Url and turn it into a Proxy; subclasses
' supply Url and the parsing in ToProxy. UpdateProxy limits fetches to one per 60 seconds unless
' forced, announces every result, and passes successful proxies to NetworkManager.InitProxy.
Imports System.Net
Imports System.Net.NetworkInformation

Public MustInherit Class ProxyGenerator
    Public MustOverride Function ToProxy(result As String) As Task(Of Proxy)
    Public MustOverride Property Url As String

    Public Overridable Property LastProxyTime As Date
    Public Overridable Async Function GetRandomProxyAsync() As Task(Of Proxy)
        LastProxyTime = Now
        Dim result As Proxy
        Using wc As WebClient = New WebClient()
            ' Setting Proxy to Nothing makes the download bypass the current default proxy.
            wc.Proxy = Nothing
            Try
                Dim reply = Await wc.DownloadStringTaskAsync(Url)
                result = Await ToProxy(reply)
            Catch ex As Exception
                MetricaManager.ReportError(ex)
                ' A failure becomes a Proxy carrying the exception rather than a thrown error, so
                ' callers check its exception field.
                result = New Proxy(ex)
            End Try
        End Using

        result.server = Url.SplitEx("//").LastOrDefault.SplitEx("/").First
        Return result
    End Function

    Public Overridable Async Function UpdateProxy(Optional force As Boolean = False) As Task
        If Not NetworkInterface.GetIsNetworkAvailable() Then Return
        ' LastProxyTime is set when a fetch starts, so a call less than 60 seconds later is
        ' skipped. The default Date lets the first call through.
        If Not force AndAlso DateDiff(DateInterval.Second, LastProxyTime, Now) < 60 Then Return
        Dim newProxy = Await GetRandomProxyAsync()
        ' The notification is shown for failed fetches too.
        NotificationsManager.AddNotification(New ControlProxyOn(), newProxy)
        If newProxy.exception Is Nothing Then
            NetworkManager.InitProxy(newProxy)
        End If

    End Function
End Class
