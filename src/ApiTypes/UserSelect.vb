' Holds one selectable entry with an id, first and last name and a small photo, for lists where
' items are ticked on and off. Only IsSelected raises a change notification, so after creation
' only selection changes reach bound views.
Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
Public Class UserSelect
    Inherits NotifyPropertyChanged
    ''' <summary>
    ''' Не для пользователей, а для чатов VK
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property chat_id As Int32
    ''' <summary>
    ''' Fills every field except chat_id, which stays 0 unless it is set afterwards.
    ''' </summary>
    Sub New(id As Int32, firstName As String, lastName As String, photo50 As String, selected As Boolean)
        Me.id = id
        Me.first_name = firstName
        Me.last_name = lastName
        Me.photo_50 = photo50
        Me.IsSelected = selected
    End Sub
    Sub New()

    End Sub
    Public Property id As Int32
    Public Property first_name As String
    Public Property last_name As String
    Public Property photo_50 As String
    Private _isSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            _isSelected = value
            OnPropertyChanged("IsSelected")
        End Set
    End Property
    Public ReadOnly Property full_name As String
        Get
            ' Joins the names with one space, so a first name with last_name Nothing gives that
            ' name plus a trailing space, because & treats Nothing as empty.
            Return Me.first_name & " " & Me.last_name
        End Get
    End Property
End Class
End Namespace
