Namespace ApiTypes
''' <summary>
''' https://vk.com/dev/objects/video
''' </summary>
''' <remarks></remarks>
Public Class video
    ''' <summary>
    ''' идентификатор видеозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property id As Int32
    ''' <summary>
    ''' идентификатор владельца видеозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property owner_id As Int32
    ''' <summary>
    ''' название видеозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property title As String
    ''' <summary>
    ''' описание видеозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property description As String
    ''' <summary>
    ''' длительность ролика в секундах
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property duration As Int32
    ''' <summary>
    ''' адрес страницы с плеером для воспроизведения ролика
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property link As String

    ''' <summary>
    ''' Preview image URLs; each stays Nothing when the reply lacks that field, so check before
    ''' loading.
    ''' </summary>
    Public Property photo_130 As String
    Public Property photo_320 As String
    Public Property photo_640 As String
    ''' <summary>
    ''' Bracketed because Date is a VB keyword; the property is still named date for JSON mapping.
    ''' </summary>
    Public Property [date] As Integer
    ''' <summary>
    ''' Counts default to 0 when absent, so 0 does not tell "none" from "not returned".
    ''' </summary>
    Public Property views As Integer
    Public Property comments As Integer
    ''' <summary>
    ''' url плеера
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property player As String
    ''' <summary>
    ''' ключ доступа к закрытому видео
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property access_key As String
End Class
End Namespace
