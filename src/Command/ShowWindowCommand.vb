' An ICommand that brings MyWindow1 to the front: a minimized window is set back to Normal, then
' it is shown, made visible and activated, whatever the parameter.
Imports System.Windows.Input

Namespace Command
''' <summary>
''' Brings the main window back: restored if minimized, shown and activated.
''' </summary>
Public Class ShowWindowCommand
    Implements ICommand

    ''' <summary>
    ''' Never raised here, since CanExecute always returns True.
    ''' </summary>
    Public Event CanExecuteChanged(sender As Object, e As EventArgs) Implements ICommand.CanExecuteChanged

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If MyWindow1.WindowState = WindowState.Minimized Then MyWindow1.WindowState = WindowState.Normal
        MyWindow1.Show()
        MyWindow1.Visibility = Visibility.Visible
        MyWindow1.Activate()
    End Sub

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function
End Class
End Namespace
