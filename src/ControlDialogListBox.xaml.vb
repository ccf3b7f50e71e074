''' <summary>
''' The message list of one open dialog.
''' </summary>
Public Class ControlDialogListBox
End Class
