' Shows a help tip in a popup that its button toggles open and closed.
Imports System.Windows.Controls.Primitives

Public NotInheritable Class HelpButton
    Private _tipText As String

    Property TipText As String
        Get
            Return _tipText
        End Get
        Set(value As String)
            _tipText = value
            ' The popup's text block shows whatever text was last set here.
            TipTextBlock.Text = value
        End Set
    End Property

    Private Sub TipButton_OnClick(sender As Object, e As RoutedEventArgs)
        TipPopup.IsOpen = Not TipPopup.IsOpen
    End Sub
End Class
