' Loads the group list once, when the control first becomes visible, using the editor filter.
Imports System.Windows

Public NotInheritable Class GroupSelectControl
    Private Sub GroupSelectControl_OnInitialized(sender As Object, e As EventArgs)

    End Sub

    Private Async Sub GroupSelectControl_OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        If Me.Visibility = Visibility.Visible AndAlso Me.GroupsComboBox.ItemsSource Is Nothing Then
            Me.GroupsComboBox.ItemsSource = (Await Api.Ex.ApiClients.ApiClient.CurrentClient.Groups.Get(
                "", True, Api.Groups.GetFilter.editor))?.items
            ' A null response leaves ItemsSource null, so loading retries on the next visibility
            ' change.
            If Me.GroupsComboBox.Items.Count > 0 Then Me.GroupsComboBox.SelectedIndex = 0
        End If
    End Sub
End Class
