' Pairs one request parameter key with its string value.
Namespace types
Class request_param
    Property key As String
    Property value As String
End Class
End Namespace
