' Models a sticker with two vk_image arrays; photo_64 and photo_128 derive from images, and
' vk_image_with_type adds a type string.
Imports MicroVK.Api.Enums

Namespace ApiTypes
Public Class sticker
    Public Property product_id As Integer
    Public Property sticker_id As Integer
    Public Property images As vk_image() 'Массив, содержащий информацию об изображениях стикера
    Public Property images_with_background As vk_image() 'Массив, содержащий информацию об изображениях стикера на тёмном фоне

    ''' <summary>
    ''' Returns the url of the first image exactly 64 pixels wide, or Nothing when none matches;
    ''' images must not be Nothing.
    ''' </summary>
    Public ReadOnly Property photo_64 As String
        Get
            Return Me.images.FirstOrDefault(Function(image) image.width = 64)?.url
        End Get
    End Property

    Public ReadOnly Property photo_128 As String
        Get
            Return Me.images.FirstOrDefault(Function(image) image.width = 128)?.url
        End Get
    End Property
End Class

Public Class vk_image
    Public Property url As String
    Public Property width As Integer
    Public Property height As Integer
End Class
Public Class vk_image_with_type
    Inherits vk_image
    Public Property type As String
End Class

End Namespace
