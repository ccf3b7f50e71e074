' Plain video record with ids, text fields, counts and preview links; its properties carry no
' change notifications and are only stored.
Namespace types
Public Class video

    Public Property id As Integer
    Public Property owner_id As Integer
    Public Property title As String
    Public Property description As String
    Public Property duration As Integer
    Public Property link As String
    Public Property photo_130 As String
    Public Property photo_320 As String
    Public Property photo_640 As String
    Public Property [date] As Integer
    Public Property views As Integer
    Public Property comments As Integer
    Public Property player As String
    ''' <summary>
    ''' access_key is stored as given; nothing here reads it.
    ''' </summary>
    Public Property access_key As String

End Class
End Namespace
