' Bindable model of one dialog: its last message, the user or chat it is with, an unread count,
' and a verified flag. Setters for unread, message and user raise change notifications, but chat
' and verified do not, so later changes to those two are not pushed to listeners.
Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
Public Class dialog
    Inherits NotifyPropertyChanged
    Private _unread As Integer

    Public Property unread As Integer
        Get
            Return _unread
        End Get
        Set(value As Integer)
            _unread = value
            OnPropertyChanged("unread")
            ' unread_string is computed from unread, so it must be re-announced here or its
            ' displayed text would go stale.
            OnPropertyChanged("unread_string")
        End Set
    End Property

    Public ReadOnly Property unread_string As String
        Get
            ' Counts above 99 show as "∞", so 100 gives "∞" and 99 gives "99".
            If unread > 99 Then
                Return "∞"
            Else
                Return unread.ToString()
            End If
        End Get
    End Property

    Private _message As message
    Public Property message As message
        Get
            Return _message
        End Get
        Set(value As message)
            _message = value
            OnPropertyChanged("message")
        End Set
    End Property


    Private _chat As chat
    Public Property chat As chat
        Get
            Return _chat
        End Get
        Set(value As chat)
            _chat = value
        End Set
    End Property


    Private _user As user
    Public Property user As user
        Get
            Return _user
        End Get
        Set(value As user)
            _user = value
            OnPropertyChanged("user")
        End Set
    End Property


    Private _verified As Boolean
    Public Property verified As Boolean
        Get
            Return _verified
        End Get
        Set(value As Boolean)
            _verified = value
        End Set
    End Property


End Class
End Namespace
