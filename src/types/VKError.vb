' Holds an API error reply: code, message, redirect URI and request parameters.
Namespace types
Friend Class VKError
    Public Property redirect_uri As String
    Public Property error_code As Integer
    Public Property error_msg As String
    Public Property request_params As request_param()
End Class
End Namespace
