' Holds a value and a maximum, each setter storing the number and raising a change notification
' under its property name.
Imports FirstFloor.ModernUI.Presentation
Namespace types
Public Class ExtAudio
    Inherits NotifyPropertyChanged
    Private _value1 As Double
    ''' <summary>
    ''' Maximum starts at 100; Value is never clamped to it.
    ''' </summary>
    Private _max1 As Double = 100


    Public Property Value As Double
        Get
            Return _value1
        End Get
        Set
            _value1 = Value
            OnPropertyChanged("Value")
        End Set
    End Property


    Public Property Maximum As Double
        Get
            Return _max1
        End Get
        Set
            _max1 = Value
            OnPropertyChanged("Maximum")
        End Set
    End Property
End Class
End Namespace
