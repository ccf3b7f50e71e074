''' <summary>A spare window of the program (My.Windows.Window1).</summary>
Public Class Window1
    Inherits Window
End Class
