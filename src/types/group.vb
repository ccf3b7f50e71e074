' Plain group record with id, name, photo and screen name, no notifications.
Namespace types
Public Class group

    Public Property id As Integer
    Public Property name As String
    Public Property photo_50 As String
    Public Property screen_name As String

End Class
End Namespace
