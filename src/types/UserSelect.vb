' Holds a selectable user for binding; only IsSelected raises a change notification, so later
' changes to the other properties are not pushed to views.
Imports FirstFloor.ModernUI.Presentation
Namespace types
Public Class UserSelect : Inherits NotifyPropertyChanged
    Private _selected1 As Boolean

    Public Sub New(id As Integer, firstName As String, lastName As String, photo50 As String, selected As Boolean)
        Me.id = id
        Me.first_name = firstName
        Me.last_name = lastName
        Me.photo_50 = photo50
        Me.IsSelected = selected
    End Sub
    ''' <summary>
    ''' Neither constructor sets chat_id, so it stays 0 until assigned.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property id As Integer

    Public Property first_name As String

    Public Property last_name As String

    Public Property photo_50 As String
    Public Property chat_id As Integer

    Public Property IsSelected As Boolean
        Get
            Return _selected1
        End Get
        Set
            _selected1 = Value
            OnPropertyChanged("IsSelected")
        End Set
    End Property

    ''' <summary>
    ''' Ann and Lee give Ann Lee; a Nothing part counts as empty, leaving a trailing or leading
    ''' space.
    ''' </summary>
    ReadOnly Property full_name As String
        Get
            Return Me.first_name + " " + Me.last_name
        End Get
    End Property
End Class
End Namespace
