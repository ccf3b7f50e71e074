' Tracks whether a user is online and their last-seen time as text, and notifies bound views on
' each change.
Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
Public Class lastActivity
    Inherits NotifyPropertyChanged
    Private _online As Boolean
    Public Property online As Boolean
        Get
            Return _online
        End Get
        Set(value As Boolean)
            ' Both setters raise the notification on every assignment, even when the new value
            ' equals the old one.
            _online = value
            OnPropertyChanged("online")

        End Set
    End Property
    Private _time As String
    Public Property time As String
        Get
            Return _time
        End Get
        Set(value As String)
            _time = value
            OnPropertyChanged("time")
        End Set
    End Property
End Class
End Namespace
