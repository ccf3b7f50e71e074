' Describes one display: its device name, bounds and primary flag are copied from a Windows Forms
' Screen, and it also holds a screenshot image. Only Screenshot raises PropertyChanged, so
' bindings to the other properties don't see later changes.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging

Public Class ImageScreen
    Implements INotifyPropertyChanged
    Dim _screenshot As BitmapSource
    Public Property DeviceName As String
    Public Property Bounds As System.Drawing.Rectangle
    Public Property Screenshot As BitmapSource
        Set(value As BitmapSource)
            _screenshot = value
            ' The new image is stored before the event fires, and the event fires even when the
            ' same image is assigned again.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Screenshot"))
        End Set
        Get
            Return _screenshot
        End Get
    End Property

    Public Property Primary As Boolean
    Public Sub New()
    End Sub
    Sub New(screen As Forms.Screen)
        Me.Bounds = screen.Bounds
        Me.Primary = screen.Primary
        Me.DeviceName = screen.DeviceName
    End Sub
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
End Class
