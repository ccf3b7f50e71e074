Imports System.Windows.Controls
Imports System.Windows.Threading

Public Class DelayedTextBox
    Inherits TextBox

    Dim _timer1 As DispatcherTimer

    Public Sub New()
        Me.Delay = 500
    End Sub

    Public Property Delay As Integer

    Protected Overrides Sub OnInitialized(e As System.EventArgs)
        MyBase.OnInitialized(e)
        ' The interval is read only here, once, so changing Delay after initialization does not
        ' affect the timer. The default is 500 ms.
        _timer1 = New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, Me.Delay)}
        RemoveHandler _timer1.Tick, AddressOf timer1_Tick
        AddHandler _timer1.Tick, AddressOf timer1_Tick

    End Sub

    Private Sub timer1_Tick(sender As Object, e As EventArgs)
        _timer1.Stop()
        RaiseEvent DelayedTextChanged()
    End Sub


    Protected Overrides Sub OnTextChanged(e As TextChangedEventArgs)
        ' Stopping and restarting resets the countdown on every keystroke, so DelayedTextChanged
        ' fires once, Delay ms after typing pauses. Text set before initialization, when there is
        ' no timer yet, raises none.
        _timer1?.Stop()
        _timer1?.Start()
        MyBase.OnTextChanged(e)
    End Sub


    Public Event DelayedTextChanged As Action

End Class
