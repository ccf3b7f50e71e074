' GetUserInfo pairs a user_info with a lastActivity as plain properties, while lastActivity raises
' change notifications for its online flag and time text on every set.
Imports FirstFloor.ModernUI.Presentation
Namespace types
Class GetUserInfo
    Public Property user As user_info
    Public Property lastActivity As lastActivity
End Class
Public Class lastActivity : Inherits NotifyPropertyChanged
    Private _online1 As Boolean
    Private _time1 As String
    Public Property online As Boolean
        Get
            Return _online1
        End Get
        Set
            _online1 = Value
            OnPropertyChanged("online")
        End Set
    End Property

    ''' <summary>
    ''' time is kept as raw text; no parsing happens here.
    ''' </summary>
    Public Property time As String
        Get
            Return _time1
        End Get
        Set
            _time1 = Value
            OnPropertyChanged("time")
        End Set
    End Property
End Class
End Namespace
