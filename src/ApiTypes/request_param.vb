' One key and value pair, both held as strings.
Namespace ApiTypes
    Public Class request_param
        Public Property key As String
        Public Property value As String
    End Class
End Namespace
