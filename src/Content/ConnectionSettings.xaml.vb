''' <summary>
''' The proxy settings (ProxyMode, ProxyAdress, ProxyPort, ProxyLogin, ProxyPassword) and the
''' network errors NetworkManager has collected, newest first.
''' </summary>
Public NotInheritable Class ConnectionSettings
    Private Sub ConnectionSettings_OnLoaded(sender As Object, e As RoutedEventArgs)
        ' A PasswordBox cannot be bound, so the password is copied in and out here.
        ProxyPasswordBox.Password = My.Settings.ProxyPassword
        ' Errors are also added from worker threads; the list then takes them on its own thread.
        BindingOperations.EnableCollectionSynchronization(NetworkManager.ErrorCollection, NetworkManager.ErrorCollection)
        ErrorsListBox.ItemsSource = NetworkManager.ErrorCollection
    End Sub

    Private Sub ProxyPasswordBox_OnPasswordChanged(sender As Object, e As RoutedEventArgs)
        My.Settings.ProxyPassword = ProxyPasswordBox.Password
    End Sub
End Class
