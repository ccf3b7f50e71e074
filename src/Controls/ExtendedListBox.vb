' Derives from ListBox without adding or overriding any members.
Imports System.Windows.Controls

Namespace Controls
Public Class ExtendedListBox
    Inherits ListBox

End Class
End Namespace
