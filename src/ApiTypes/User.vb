' Models a user profile for binding: name, photos and online status. The online and online_mobile
' setters notify the derived online_pc as well, and photo falls back to photo_50.
Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
    Public Class user
        Inherits NotifyPropertyChanged

        Property id As Integer
        Property deactivated As String
        Property first_name As String
        Property last_name As String
        Private _photo As String

        Property photo As String
            Get
                ' Copies photo_50 into the field on the first empty read, so a later photo_50
                ' change is missed unless photo is set again.
                If _photo.IsNullOrEmpty Then _photo = photo_50
                Return _photo
            End Get
            Set(value As String)
                _photo = value
            End Set
        End Property

        Property photo_100 As String
        Property sex As Integer
        ReadOnly Property full_name As String
            Get
                ' Joins the names with one space; a missing last name leaves a trailing space, as
                ' in "Ann ".
                Return first_name & " " & last_name
            End Get
        End Property

        Property photo_50 As String
        Private _onlineMobile As Boolean

        Property online_mobile As Boolean
            Get
                Return _onlineMobile
            End Get
            Set(value As Boolean)
                _onlineMobile = value
                ' online_pc derives from both flags, so each setter notifies it too.
                OnPropertyChanged("online_pc")
                OnPropertyChanged("online_mobile")
            End Set
        End Property

        Property online_app As String
        Private _online As Boolean

        Property online As Boolean
            Get
                Return _online
            End Get
            Set(value As Boolean)
                _online = value
                OnPropertyChanged("online_pc")
                OnPropertyChanged("online")
            End Set
        End Property

        ReadOnly Property online_pc As Boolean
            Get
                OnPropertyChanged("online_mobile")
                ' True only when online is True and online_mobile is False.
                Return online AndAlso Not online_mobile
            End Get
        End Property

        Property verified As Boolean
    End Class
End Namespace
