Imports MicroVK.Api.Enums

Namespace ApiTypes
Public Class doc
    Public Property id As Integer
    Public Property owner_id As Integer
    Public Property title As String 'Заголовок документа
    Public Property size As Integer 'Размер в байтах
    Public Property ext As String 'Расширение документа
    Public Property url As String 'Ссылка на документ
    Public Property photo_100 As String 'URL уменьшенной копии документа. Существует если документ картинка
    Public Property photo_130 As String 'URL обычной копии документа. Существует если документ картинка
    Public Property preview As doc_preview 'Содержит объект, в котором содержится уникальный URL-адрес flash-плеера
    Public Property type As DocTypes
    ''' <summary>
    ''' Long here, unlike photo.date, which is kept as a string.
    ''' </summary>
    Public Property [date] As Long
End Class
'doc_preview
Public Class doc_preview
    Public Property photo As doc_preview_photo
    Public Property video As doc_preview_video
    Public Property audio_msg As audio_msg
    Public Property graffiti As graffiti
End Class
Public Class doc_preview_video
    Public Property src As String 'Ссылка на видеозапись
    Public Property width As Integer 'Ширина видеозаписи
    Public Property height As Integer 'Высота видеозаписи
    ''' <summary>
    ''' Long, whereas doc.size is Integer.
    ''' </summary>
    Public Property file_size As Long 'Размер в байтах
End Class
Public Class doc_preview_photo
    Public Property sizes As photo_size() 'Разные размеры фото
End Class
''' <summary>
''' Width and height are strings here, while graffiti and video sizes are integers; convert before
''' arithmetic.
''' </summary>
Public Class photo_size
    Public Property src As String 'Ссылка на изображение
    Public Property width As String 'Ширина изображения
    Public Property height As String 'Высота изображения
    Public Property type As String 's,m,x,y,z,w
End Class
Public Class graffiti
    Public Property src As String 'Уникальный URL-адрес flash-фоновой подложки
    Public Property width As Integer 'Ширина изображения в пикселях
    Public Property height As Integer 'Высота изображения в пикселях
End Class
''' <summary>
''' Extends ExtAudio, so a voice message can be passed wherever ExtAudio is expected.
''' </summary>
Public Class audio_msg
    Inherits ExtAudio
    Public Property duration As Integer 'Длительность сообщения в секундах
    Public Property waveform As Integer() 'Массив, по которому можно построить waveform сообщения
    Public Property link_ogg As String 'Ссылка на .ogg-файл сохраненного аудиосообщения
    Public Property link_mp3 As String 'Ссылка на .mp3-файл сохраненного аудиосообщения
End Class
End Namespace
