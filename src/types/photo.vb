' Plain photo record adding ids, several photo_ link texts, size and caption to AttachmentHelper;
' none raise change notifications.
Namespace types
Public Class photo
    Inherits AttachmentHelper

    Public Property id As Integer
    Public Property album_id As Integer
    Public Property owner_id As Integer
    Public Property photo_75 As String
    Public Property photo_130 As String
    Public Property photo_604 As String
    Public Property photo_807 As String
    Public Property photo_1280 As String
    Public Property photo_2560 As String
    Public Property width As Integer
    Public Property height As Integer
    Public Property text As String
    ''' <summary>
    ''' date is text here, unlike the Integer date on video.
    ''' </summary>
    Public Property [date] As String

End Class
End Namespace
