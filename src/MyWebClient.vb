' Makes a WebClient whose requests carry a timeout given in seconds, applied as each request is
' created.
Imports System.Net

Public Class MyWebClient
    Inherits WebClient
    ' Таймаут в секундах
    Private ReadOnly _timeout As Integer

    Public Sub New(ByVal timeout As Integer)
        _timeout = timeout
    End Sub

    Public Sub New()
    End Sub

    Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest
        Dim request As WebRequest = MyBase.GetWebRequest(address)
        ' Zero, as left by the parameterless constructor, keeps the default timeouts; 30 becomes
        ' 30000 ms.
        If _timeout > 0 Then
            request.Timeout = _timeout * 1000
            Dim hwreq = TryCast(request, HttpWebRequest)
            If hwreq IsNot Nothing Then
                hwreq.ReadWriteTimeout = _timeout * 1000
            End If
        End If
        Return request
    End Function
End Class
