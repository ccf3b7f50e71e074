''' <summary>
''' The sign-in validation window: shows the redirect_uri page in a browser and reports the
''' address where the check ends (success=1 or fail=1) through OnMessage, then closes.
''' </summary>
Public NotInheritable Class AuthValidation
    Public Event OnMessage(url As String)

    Public Sub New(redirectUri As String)
        InitializeComponent()
        Owner = OtherApi.MyWindow1
        WebBrowser1.Navigate(redirectUri)
    End Sub

    Private Sub WebBrowser1_OnNavigated(sender As Object, e As NavigationEventArgs)
        Dim url = e.Uri.ToString()
        If url.Contains("success=") OrElse url.Contains("fail=") Then
            Close()
            RaiseEvent OnMessage(url)
        End If
    End Sub
End Class
