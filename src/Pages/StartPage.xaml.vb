''' <summary>
''' The sign-in page: the network, internet and API checks first, then the sign-in form.
''' </summary>
Public Class StartPage
    Private Sub StartPage_OnLoaded(sender As Object, e As RoutedEventArgs)
        ProxyAutoSetup1.Update()
    End Sub

    Private Sub ProxyAutoSetup1_EndSetup() Handles ProxyAutoSetup1.EndSetup
        ProxyAutoSetup1.Visibility = Visibility.Collapsed
        AuthDirect1.Visibility = Visibility.Visible
    End Sub

    Private Sub ProxyAutoSetup1_UpdateMemberCount(count As Integer?) Handles ProxyAutoSetup1.UpdateMemberCount
        MemberCountTextBlock.Text = "Пользователей MicroVK: " & count
        MemberCountTextBlock.Visibility = (count IsNot Nothing).ToVisibility()
    End Sub
End Class
