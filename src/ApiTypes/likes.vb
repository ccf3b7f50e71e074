' The repost and likes counters raise a change notification on each set of the count or the user
' flag, so bound views refresh. Notifications are sent even when the value is unchanged.
Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
Public Class repost
    Inherits NotifyPropertyChanged

    Public Property count As Integer
        Get
            Return _count
        End Get
        Set(value As Integer)
            _count = value
            OnPropertyChanged("count")
        End Set
    End Property

    Public Property user_reposted As Boolean
        Get
            Return _userReposted
        End Get
        Set(value As Boolean)
            _userReposted = value
            OnPropertyChanged("user_reposted")
        End Set
    End Property

    Private _count As Integer
    Private _userReposted As Boolean
End Class

Public Class likes
    Inherits NotifyPropertyChanged

    Public Property count As Integer
        Get
            Return _count
        End Get
        Set(value As Integer)
            _count = value
            OnPropertyChanged("count")
        End Set
    End Property

    Public Property user_likes As Boolean
        Get
            Return _userLikes
        End Get
        Set(value As Boolean)
            _userLikes = value
            OnPropertyChanged("user_likes")
        End Set
    End Property

    ''' <summary>
    ''' can_like and can_publish are plain auto-properties that raise no notification, so later
    ''' changes to them won't reach bindings.
    ''' </summary>
    Public Property can_like As Boolean

    Public Property can_publish As Boolean

    Private _userLikes As Boolean
    Private _count As Integer
End Class
End Namespace
