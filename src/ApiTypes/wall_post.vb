' Models a wall post and keeps several id fields in step, so readers get a usable value whichever
' field the JSON supplied. source_id and owner_id fall back to from_id and source_id while unset
' (zero), and setting source_id or post_id also writes from_id or id. The date getter turns stored
' Unix seconds into display text, and name chooses between the owner and source names for copied
' photo posts.
Imports MicroVK.Api
Imports MicroVK.Attributes
Imports Newtonsoft.Json
Imports System.ComponentModel

Namespace ApiTypes
''' <summary>
''' Wall post item class.
''' </summary>
Public Class wall_post
    Inherits SetDockAttachments

    Public Property photos As VKList(Of photo)
    Public Property photo_tags As VKList(Of photo)
    Public Property source_photo As String
    Public Property IsMessage As Boolean

    Public Property type As Enums.NewsTypes

    Private _sourceId As Int32

    Public Property source_id As Int32
        Get
            Return If(_sourceId = 0, from_id, _sourceId)
        End Get
        Set(value As Int32)
            ' This also overwrites from_id, so a later from_id assignment changes what source_id
            ' returns only while _sourceId is zero.
            _sourceId = value
            from_id = value
        End Set
    End Property

    Public Property friends As VKList(Of vk_list_user_uid)

    Private _date As String

    Public Property [date] As String
        Get
            ' The stored text must be Unix seconds. The getter returns a formatted local time, so
            ' reading and writing back does not round-trip.
            Dim d = System.DateTimeOffset.FromUnixTimeSeconds(CInt(_date)).DateTime.ToLocalTime
            ' For example, 5 March at 14:07 local time gives "5 Mar 14:07", and month names follow
            ' the current culture.
            Return d.ToString("d MMM HH:mm")
        End Get
        Set(value As String)
            _date = value
        End Set
    End Property

    Public Property copy_history As wall_post()
    Public ReadOnly Property IsCompactView As Boolean
        Get
            Return IsMessage OrElse IsCopyHistory
        End Get
    End Property

    Public Property copy_owner_id As String
    Public Property from_id As Int32

    Private _postId As Int32

    Public Property post_id() As Int32
        Get
            Return _postId
        End Get
        Set(value As [Int32])
            ' This copies the value into id too, but assigning id directly later does not change
            ' post_id.
            id = value
            _postId = value
        End Set
    End Property

    Public Property source_name As String

    Friend Sub SetFromName(name As String)
        source_name = name
        OnPropertyChanged("source_name")
    End Sub

    Public Property id As Int32
    Public Property IsCopyHistory As Boolean
    Public Property likes As likes
    Public Property reposts As repost
    Public Property comments As comments
    Public Property views As view

    Private _ownerId As Int32

    Public Property owner_id As Int32
        Get
            ' The fallback chains through source_id: with owner and source both zero and from_id
            ' 42, owner_id reads 42.
            Return If(_ownerId = 0, Me.source_id, _ownerId)
        End Get
        Set(value As Int32)
            _ownerId = value
        End Set
    End Property

    Public Property owner_name As String

    Public Property post_type As String
    Public Property text As String

    ''' <summary>
    ''' Id of the user wall where this post as published
    ''' </summary>
    Public Property to_id As Int32

    Public Property name As String
        Get
            ' Assigned values are discarded, so name always comes from IsCopyHistory, post_type
            ' and the two name fields.
            Return If(IsCopyHistory = True AndAlso post_type = "photo", Me.owner_name, Me.source_name)
        End Get
        Set(ByVal value As [String])
        End Set
    End Property

    Public Property from As SearchHints

    Public Property access_key As String
End Class
End Namespace
