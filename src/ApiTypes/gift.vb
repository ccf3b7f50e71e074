Namespace ApiTypes
Public Class gift
    ''' <summary>
    ''' идентификатор подарка
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property id As Int32
    ''' <summary>
    ''' Thumbnail URLs; each stays Nothing when absent from the reply.
    ''' </summary>
    Public Property thumb_256 As String
    Public Property thumb_96 As String
    Public Property thumb_48 As String
End Class
End Namespace
