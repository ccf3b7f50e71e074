' Data holders for a city, by id and title, and a university entry with faculty, chair and
' graduation.
Namespace ApiTypes
Public Class city
    Public Property id As Int32
    Public Property title As String

End Class

Public Class university
    Public Property id As Integer
    Public Property name As String
    Public Property faculty_name As String
    Public Property chair_name As String
    Public Property graduation As Integer

End Class
End Namespace
