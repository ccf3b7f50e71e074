' Calls ThemeManager.Update on the attached window once on attach, and again when its
' SourceInitialized event first fires, once the native window handle exists. The handler then
' unsubscribes itself.
Imports System.Windows
Imports System.Windows.Interactivity

Public Class MicroVKGlowWindowBehavior
    Inherits Behavior(Of Window)

    Protected Overrides Sub OnAttached()
        AddHandler AssociatedObject.SourceInitialized, AddressOf AssociatedObject_SourceInitialized
        ThemeManager.Update(AssociatedObject)
    End Sub

    Private Sub AssociatedObject_SourceInitialized(sender As Object, e As EventArgs)
        RemoveHandler AssociatedObject.SourceInitialized, AddressOf AssociatedObject_SourceInitialized
        ThemeManager.Update(AssociatedObject)
    End Sub


End Class
