' Models a VK conversation as a bindable object. Most members are plain auto-properties, but
' unread_count raises change notifications so that bound views refresh both the count and its
' display string.
Namespace Api
Public Class conversation
    Inherits FirstFloor.ModernUI.Presentation.NotifyPropertyChanged
    Public Property peer As peer
    Public Property in_read As Integer
    Public Property out_read As Integer
    Public Property important As Boolean
    Public Property unanswered As Boolean
    Public Property push_settings As push_settings
    Public Property can_write As can_write
    Public Property chat_settings As chat_settings
    Private _unreadCount As Integer
    Public Property unread_count As Integer
        Get
            Return _unreadCount
        End Get
        Set(value As Integer)
            _unreadCount = value
            OnPropertyChanged("unread_count")
            ' unread_string is derived from unread_count and has no setter, so it must be notified
            ' here as well.
            OnPropertyChanged("unread_string")
        End Set
    End Property
    Public ReadOnly Property unread_string As String
        Get
            ' Counts above 99 display as ∞: 100 gives "∞", while 99 gives "99".
            If unread_count > 99 Then Return "∞" Else Return unread_count.ToString
        End Get
    End Property
    Public ReadOnly Property chat_id As Integer
        Get
            ' For peers that are not chats, Nothing converts to 0 because the property is an
            ' Integer.
            Return If(peer.type = peer_type.chat, peer.local_id, Nothing)
        End Get
    End Property
    Public ReadOnly Property peer_id As Integer
        Get
            Return peer.id
        End Get
    End Property
End Class
End Namespace
