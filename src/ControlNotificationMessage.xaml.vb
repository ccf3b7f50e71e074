''' <summary>
''' A new message: the sender and the text; a click opens the dialog.
''' </summary>
Public Class ControlNotificationMessage
    Private Sub OnClick(sender As Object, e As MouseButtonEventArgs)
        Call New Command.OpenDialogFromNotyfyCommand().Execute(DataContext)
    End Sub
End Class
