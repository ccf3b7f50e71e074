' Sticker data: an integer id, three image strings named for 64, 128 and 256, and integer width
' and height.
Imports Newtonsoft.Json
Namespace types
Public Class sticker
#Region "Structure"

    Public Property id As Integer

    Public Property photo_64 As String

    Public Property photo_128 As String

    Public Property photo_256 As String

    Public Property width As Integer

    Public Property height As Integer
#End Region
End Class
End Namespace
