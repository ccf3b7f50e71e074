' Graffiti image data: a source string plus integer width and height.
Imports Newtonsoft.Json
Namespace types
Public Class graffiti
#Region "Structure"
    Public Property src As String
    Public Property width As Integer
    Public Property height As Integer
#End Region
End Class
End Namespace
