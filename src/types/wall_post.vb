' Models a wall or news post whose identifiers fall back on one another. source_id falls back to
' from_id when unset, and owner_id falls back to source_id, so setting source_id alone makes all
' three read the same. Setting post_id also overwrites id, and the date getter turns stored Unix
' seconds into short local text. SetFromName updates source_name and calls OnPropertyChanged so
' the displayed name refreshes.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports MicroVK.Api
Imports MicroVK.Api.Enums
Namespace types
Public Class wall_post
    Inherits SetDockAttachments
#Region "Property"
    Public Property photos As photo_list
    Public Property photo_tags As photo_list
    Public Property source_photo As String
    ''' <remarks>Выводить сообщение как картинку</remarks>
    Public Property IsMessage As Boolean
    Public Property type As NewsTypes
    Private _sourceId As Integer
    Public Property source_id As Integer
        Get
            ' Zero counts as unset, so from_id 42 with no source_id assigned reads back as 42.
            Return If(_sourceId = 0, from_id, _sourceId)
        End Get
        Set(value As Integer)
            _sourceId = value
            ' Keeps from_id equal to the new source so reads of either property agree.
            from_id = value
        End Set
    End Property
    Public Property friends As user_id_list
    Private _date1 As String
    Public Property [date] As String
        Get
            ' The stored string must be numeric Unix seconds within Int32 range, or CInt throws;
            ' "0" gives 1 Jan 1970 00:00 UTC shifted to the local zone.
            Dim ldate = DateTimeOffset.FromUnixTimeSeconds(CInt(_date1)).DateTime.ToLocalTime()
            Return ldate.ToString("d MMM HH:mm")
        End Get
        Set(value As String)
            _date1 = value
        End Set
    End Property
    Public Property copy_history As wall_post()
    ReadOnly Property IsCompactView As Boolean
        Get
            ' Compact layout applies when either the message flag or the copy-history flag is set.
            Return IsMessage OrElse IsCopyHistory
        End Get
    End Property
    Public Property copy_owner_id As String
    Public Property from_id As Integer
    Private _postId As Integer
    Public Property post_id As Integer
        Get
            Return _postId
        End Get
        Set(value As Integer)
            ' id follows post_id on every assignment, but setting id directly leaves post_id
            ' unchanged.
            Me.id = value
            _postId = value
        End Set
    End Property
    Public Property source_name As String
    ''' <summary>
    ''' Установка имени источника новости
    ''' </summary>
    Friend Sub SetFromName(sname As String)
        Me.source_name = sname
        OnPropertyChanged("source_name")
    End Sub
    ''' <summary>
    ''' post_id - идентификатор записи на стене
    ''' friend_id - идентификатор рекомендаций друзей
    ''' message_id - id записи в личном сообщении
    ''' comment_id - id комментария записи
    ''' </summary>
    Public Property id As Integer
    ''' <remarks>Обратите внимание: когда IsCopyHistory = True и post_type = photo, в name будет записано владелец фото</remarks>
    Public Property IsCopyHistory As Boolean
    Public Property likes As likes
    Public Property reposts As repost
    Public Property comments As comments
    ''' <summary>
    ''' Количество просмотров записи
    ''' </summary>
    Public Property views As view
    Private _ownerId As Integer
    Public Property owner_id As Integer
        Get
            ' An unset owner_id reads source_id, which may in turn read from_id.
            Return If(_ownerId = 0, source_id, _ownerId)
        End Get
        Set(value As Integer)
            _ownerId = value
        End Set
    End Property
    Public Property owner_name As String
    Public Property post_type As String
    Public Property text As String
    Public Property to_id As Integer

    Public Property name As String
        Get
            ' Only a copy-history photo shows owner_name; all other posts show source_name, and
            ' assignments to name are ignored.
            Return If((IsCopyHistory AndAlso post_type = "photo"), owner_name, source_name)
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property from As SearchHints


#End Region

End Class
End Namespace
