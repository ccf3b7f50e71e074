' Branches on the mode list's selected index when the delayed search text changes.
Imports System.Windows.Controls

Public NotInheritable Class VKSelect

    Private Sub DelayedTextBox_OnDelayedTextChanged()
        Select Case ModeListBox.SelectedIndex
            Case 0
        End Select
    End Sub

    Private Sub ResultListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub
End Class
