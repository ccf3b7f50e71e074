' Holds the repost and like counters for an item. Each setter on `count` and on the user's own
' repost or like flag raises a change notification through `NotifyPropertyChanged`, even if the
' value is unchanged. This lets bound views refresh after a like or repost. `can_like` and
' `can_publish` are plain properties and raise no notification.
Imports FirstFloor.ModernUI.Presentation

Namespace types
Public Class repost
    Inherits NotifyPropertyChanged
    Private _count1 As Integer
    Property count As Integer
        Get
            Return _count1
        End Get
        Set(value As Integer)
            _count1 = value
            OnPropertyChanged("count")
        End Set
    End Property
    Private _userReposted As Boolean
    Property user_reposted As Boolean
        Get
            Return _userReposted
        End Get
        Set(value As Boolean)
            _userReposted = value
            OnPropertyChanged("user_reposted")
        End Set
    End Property
End Class

Public Class likes
    Inherits NotifyPropertyChanged
    Private _userLikes As Boolean
    Private _count1 As Integer
    Property count As Integer
        Get
            Return _count1
        End Get
        Set(value As Integer)
            _count1 = value
            OnPropertyChanged("count")
        End Set
    End Property
    Property user_likes As Boolean
        Get
            Return _userLikes
        End Get
        Set(value As Boolean)
            _userLikes = value
            OnPropertyChanged("user_likes")
        End Set
    End Property
    Property can_like As Boolean
    Property can_publish As Boolean
End Class

End Namespace
