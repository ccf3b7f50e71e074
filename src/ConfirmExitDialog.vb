''' <summary>The dialog that asks before the program closes (My.Windows.ConfirmExitDialog).</summary>
Public Class ConfirmExitDialog
    Inherits Window
End Class
