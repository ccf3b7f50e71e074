' Attaching this behavior to a window hands that window to ThemeManager.Update.
Imports System.Windows
Imports System.Windows.Interactivity
Imports FirstFloor.ModernUI.Windows.Controls
Imports FirstFloor.ModernUI.Presentation

Public Class GlowWindowBehavior
    Inherits Behavior(Of Window)

    Protected Overrides Sub OnAttached()
        ' AssociatedObject is already set when OnAttached runs, so the window is available here.
        ThemeManager.Update(MyBase.AssociatedObject)
    End Sub

End Class
