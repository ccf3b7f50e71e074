Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
''' <summary>
''' Online status for binding. Both setters notify even when the new value equals the old one.
''' </summary>
Public Class lastActivity
    Inherits NotifyPropertyChanged
    Private _online1 As Boolean
    Public Property online As Boolean
        Get
            Return _online1
        End Get
        Set(value As Boolean)
            _online1 = value
            OnPropertyChanged("online")

        End Set
    End Property
    Private _time1 As String
    ''' <summary>
    ''' Kept as a string and shown as received; nothing here parses it.
    ''' </summary>
    Public Property time As String
        Get
            Return _time1
        End Get
        Set(value As String)
            _time1 = value
            OnPropertyChanged("time")
        End Set
    End Property
End Class
End Namespace
