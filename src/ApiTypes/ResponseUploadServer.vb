' Holds the fields returned by an upload step: an error text, or server, photo, file and hash
' values with user and group ids.
Namespace ApiTypes
Public Class ResponseUploadServer
    Public Property [error] As String
    Public Property server As String
    Public Property photo As String
    Public Property [file] As String
    Public Property hash As String
    Public Property user_id As String
    Public Property group_id As String
End Class
End Namespace
