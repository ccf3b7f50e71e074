' Plain holder for long-poll connection values key, server and ts, all strings.
Namespace ApiTypes
Public Class LongPollServer
        Public Property key As String
        Public Property server As String
        Public Property ts As String
    End Class
End Namespace
