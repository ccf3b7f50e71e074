' Startup page that, once initialized, optionally awaits proxy setup and then sends the main
' window to either the start page or the message page, based on the saved access token and
' redirect_uri.
Imports System.Windows
Imports System.Windows.Controls

Public NotInheritable Class InitPage
    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

    End Sub

    Private Async Sub InitPage_OnInitialized(sender As Object, e As EventArgs)
        ' Any nonzero proxy mode swaps the status text and awaits proxy setup before the routing
        ' below.
        If My.Settings.ProxyMode > 0 Then
            InitTextBlock.Visibility = Visibility.Collapsed
            InitNetworkTextBlock.Visibility = Visibility.Visible
            Await NetworkManager.InitProxy()
        End If
        If My.Settings.AccessToken = "" OrElse Not MyExtension.IsNullOrEmpty(My.Settings.redirect_uri) Then
            My.Settings.AccessToken = ""
            OtherApi.MyWindow1.ContentSource = New Uri("Pages/StartPage.xaml", UriKind.RelativeOrAbsolute)
        Else
            ' The user is loaded before the message page is shown.
            Await OtherApi.LoadMyUser()
            OtherApi.MyWindow1.ContentSource = New Uri("Pages/PageMessage.xaml", UriKind.RelativeOrAbsolute)
        End If
    End Sub
End Class
