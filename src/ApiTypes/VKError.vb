' Holds an API error's code and message, the echoed request parameters, and optional captcha or
' redirect details.
Namespace ApiTypes
Public Class VKError
    Public Property redirect_uri As String
    Public Property error_code As Int32
    Public Property error_msg As String
    Public Property request_params As request_param()
    Public Property captcha_img As String
    Public Property captcha_sid As String
End Class
End Namespace
