Imports Newtonsoft.Json
Namespace types
''' <summary>
''' Width and height are Integer here, while photo_size keeps them as text.
''' </summary>
Public Class doc_preview_video
#Region "Structure"
    ''' <summary>
    ''' Ссылка на воспроизведение видеозаписи в Flash (при отсутствии ссылки - пустая строка).
    ''' </summary>
    Public Property src As String
    ''' <summary>
    ''' Ширина превью в точках.
    ''' </summary>
    Public Property width As Integer
    ''' <summary>
    ''' Высота превью в точках.
    ''' </summary>
    Public Property height As Integer
    ''' <summary>
    ''' Long keeps sizes above the Int32 limit of about 2 GB.
    ''' </summary>
    Public Property file_size As Long
#End Region
End Class
End Namespace
