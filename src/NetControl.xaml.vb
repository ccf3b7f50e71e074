' Shows an error indicator while the network manager holds errors, with a menu that opens the
' connection settings page or clears the list and hides the indicator. It hands itself to
' NetworkManager on initialization, and shows at once if errors were collected before it existed.
Imports System.Windows.Controls.Primitives
Imports FirstFloor.ModernUI.Presentation

Public NotInheritable Class NetControl
    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)
        NetworkManager.NetControl = Me
        If NetworkManager.ErrorCollection.Count > 0 Then
            Visibility = Visibility.Visible

        End If
    End Sub

    Private Sub ButtonBase_OnClick(sender As Object, e As RoutedEventArgs)
        ContextMenu.IsOpen = True

    End Sub

    Private Sub ViewErrorMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        OtherApi.MyWindow1.ContentSource = New Uri("Pages/PageSetting.xaml#page=ConnectionSettings", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub RemoveErrorMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        NetworkManager.ErrorCollection.Clear()
        Visibility = Visibility.Hidden
    End Sub
End Class
