' Pairs a download URL with the file name to save it under.
Namespace ApiTypes
Friend Class MicroVKDownload
    Public Property Url As String
    Public Property FileName As String
End Class
End Namespace
