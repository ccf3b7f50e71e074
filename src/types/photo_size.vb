' One photo size: source, width and height kept as strings, plus a PhotoSizeTypes kind.
Imports Newtonsoft.Json
Imports MicroVK.Api.Enums
Namespace types
Public Class photo_size
#Region "Structure"
    Public Property src As String
    Public Property width As String
    Public Property height As String
    Public Property type As PhotoSizeTypes
#End Region
End Class
End Namespace
