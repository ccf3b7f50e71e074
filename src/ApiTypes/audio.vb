Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
''' <summary>
''' Audio track from the service; inherits ExtAudio so each track also carries its own bindable
''' playback progress.
''' </summary>
Public Class audio
    Inherits ExtAudio
    Public Property id As Int32
    ''' <summary>
    ''' ID автора аудиозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>цифровое значение, положительное число</remarks>
    Public Property owner_id As Int32
    ''' <summary>
    ''' Автор аудиозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>строковое поле, не более 128 символов</remarks>
    Public Property artist As String
    ''' <summary>
    ''' Название аудиозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>строковое поле, не более 98 символов</remarks>
    Public Property title As String
    Public ReadOnly Property full_title As String
        Get
            ' Radio entries show only the title; others show "artist - title", e.g. "A" and "B"
            ' give "A - B". A missing artist counts as empty, giving " - B".
            Return If(is_radio = False, artist & " - " & title, title)
        End Get
    End Property
    ''' <summary>
    ''' Длительность аудиозаписи в секундах
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>цифровое значение, положительное число</remarks>
    Public Property duration As Int32
    ''' <summary>
    ''' ссылка на mp3-файл
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>строковое поле начинается с http://… или https://…</remarks>
    Public Property url As String
    ''' <summary>
    ''' ID текста аудиозаписи (при наличии)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>цифровое значение, положительное число</remarks>
    Public Property lyrics_id As Int32
    ''' <summary>
    ''' ID альбома 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>цифровое значение, положительное число</remarks>
    Public Property album_id As Int32
    ''' <summary>
    ''' ID жанра аудиозаписи
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>цифровое значение, положительное число</remarks>
    Public Property genre_id As Int32

    Public Property teg As String
    ''' <summary>
    ''' является ли аудиотрека в браузере радио
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property is_radio As Boolean

    ''' <summary>
    ''' Starts True on every new instance, and stays True after deserialization when the reply has
    ''' no such field.
    ''' </summary>
    Public Property isBroadCast As Boolean = True
    ''' <summary>
    ''' Является ли аудиотректом голосового сообщения
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property isAudioMsg As Boolean
End Class

''' <summary>
''' Playback progress for UI binding. Value counts against Maximum; with the default Maximum of 100,
''' Value reads as a percentage.
''' </summary>
Public Class ExtAudio
    Inherits NotifyPropertyChanged
    Private _value As Double
    ''' <summary>
    ''' No range check: values below zero or above Maximum are stored as given.
    ''' </summary>
    Public Property Value As Double
        Get
            Return _value
        End Get
        Set(value As Double)
            _value = value
            ' The name passed must match the property name exactly, or bound controls will not
            ' refresh.
            OnPropertyChanged("Value")
        End Set
    End Property

    Private _maximum As Double = 100
    Public Property Maximum As Double
        Get
            Return _maximum
        End Get
        Set(value As Double)
            _maximum = value
            OnPropertyChanged("Maximum")
        End Set
    End Property
End Class
End Namespace
