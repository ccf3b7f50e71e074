Imports FirstFloor.ModernUI.Presentation

Namespace ApiTypes
    ''' <summary>
    ''' One answer of a poll; IsSelected marks the answer the user voted for.
    ''' </summary>
    Public Class answer
        Inherits NotifyPropertyChanged

        Public Property id As Integer
        Public Property text As String
        Public Property votes As Integer
        Public Property rate As Double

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
    End Class
End Namespace
