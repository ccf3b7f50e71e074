Imports MicroVK.Api.Enums

Namespace ApiTypes
Public Class photo 'Представляет собой стандарный тип фотографии https://vk.com/dev/photo
    Public Property id As Integer 'Идентификатор фотографии
    Public Property album_id As Integer 'Идентификатор альбома, в котором находится фотография
    Public Property owner_id As Integer 'Идентификатор владельца
    Public Property width As Integer 'Ширина оригинала фотографии в пикселах
    Public Property height As Integer 'Высота оригинала фотографии в пикселах
    Public Property text As String 'Текст описания фотографии
    ''' <summary>
    ''' Each copy carries a type string plus its own width and height.
    ''' </summary>
    Public Property sizes As vk_image_with_type() 'Массив с копиями изображения в различных размерах
    ''' <summary>
    ''' Unix seconds as a string; parse to a number before sorting or comparing.
    ''' </summary>
    Public Property [date] As String 'Дата добавления в формате unixtime
End Class
End Namespace
