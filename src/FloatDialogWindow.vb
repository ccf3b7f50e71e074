''' <summary>A dialog in a window of its own beside the main window (My.Windows.FloatDialogWindow).</summary>
Public Class FloatDialogWindow
    Inherits Window
End Class
