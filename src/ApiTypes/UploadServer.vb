' Holds the address to upload to, with the target album and user ids.
Namespace ApiTypes
Public Class UploadServer
    Public Property upload_url As String
    Public Property album_id As Integer
    Public Property user_id As Integer
End Class
End Namespace
