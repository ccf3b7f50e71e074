' Models one conversation entry for data binding, raising change notifications through the
' ModernUI base class so bound views refresh when the unread count, message or user changes. The
' chat and verified auto-properties raise nothing, so views bound to them won't see later changes.
Namespace ApiTypes
Public Class dialogOld
    Inherits FirstFloor.ModernUI.Presentation.NotifyPropertyChanged

    Private _unread As Integer

    Public Property unread As Integer
        Get
            Return _unread
        End Get
        Set(value As Integer)
            _unread = value

            ' unread_string is computed from unread and has no setter, so its notification must be
            ' raised here or bindings to it go stale.
            OnPropertyChanged("unread")
            OnPropertyChanged("unread_string")
        End Set
    End Property

    Public ReadOnly Property unread_string As String
        Get
            ' Counts above 99 show as the infinity sign: 100 gives "∞", while 99 gives "99".
            If unread > 99 Then
                Return "∞"
            Else
                Return unread.ToString
            End If

        End Get
    End Property

    Private _user1 As user
    Private _message As message
    Private _from_user As user

    Public Property message As message
        Get
            Return _message
        End Get
        Set(value As message)
            _message = value
            OnPropertyChanged("message")
        End Set
    End Property

    Public Property chat As chat

    Public Property user As user
        Get
            Return _user1
        End Get
        Set(value As user)
            _user1 = value
            OnPropertyChanged("user")
        End Set
    End Property

    Public Property verified As Boolean

End Class
End Namespace
