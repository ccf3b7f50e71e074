' Holds a community's id, name, screen name, photo_50 image and verified flag.
Namespace ApiTypes
    Public Class group
        Property id As Integer
        Property name As String
        Property photo_50 As String
        Property screen_name As String
        Property verified As Boolean
    End Class
End Namespace
