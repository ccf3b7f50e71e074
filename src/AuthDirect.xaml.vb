' A sign-in view: the login button sends the typed user name and password to the OAuth token
' endpoint, and a JSON reply's token and user id go to SignIn, which stores the token, loads the
' user and moves the main window to the messages page. An Unauthorized reply that asks for
' validation opens an AuthValidation dialog instead. The dialog's messages come back through
' OnMessage and lead either to SignIn or to an error shown in ErrorTextBlock.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft.Json.Linq

''' <summary>
''' Interaction logic for AuthDirect.xaml
''' </summary>
Public NotInheritable Class AuthDirect
    Inherits UserControl

    ''' <summary>
    ''' Created on the first click and reused after that, so its credentials are the ones typed at
    ''' that first click.
    ''' </summary>
    Private _webClient As WebClient
    ''' <summary>
    ''' Holds the dialog from the latest need_validation reply; its OnMessage event is routed to
    ''' this control's OnMessage.
    ''' </summary>
    Private _authValidation As AuthValidation

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub AudioTipsHyperlink_OnClick(sender As Object, e As RoutedEventArgs)
        If AudioTipsTextBlock.Visibility = Visibility.Collapsed Then
            AudioTipsTextBlock.Visibility = Visibility.Visible
        Else
            AudioTipsTextBlock.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Async Sub OnMessage(url As String)
        ' Only a value of 1 counts, so an address with neither flag set to 1 leaves the view
        ' unchanged.
        Dim success As Integer = url.GetIntParameter("success")
        Dim [error] As Integer = url.GetIntParameter("fail")
        If success = 1 Then
            ' The address carries #success=1&access_token=…&user_id=…, as the token reply does.
            Await SignIn(url.GetParameter("access_token"), url.GetParameter("user_id"))
        ElseIf [error] = 1 Then
            ShowError("Подтверждение входа не пройдено.")
        End If
    End Sub

    Private Sub AuthDirect_OnLoaded(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' The text stays visible until the next login click collapses it.
    ''' </summary>
    Public Sub ShowError(message As String)
        ErrorTextBlock.Text = message
        ErrorTextBlock.Visibility = Visibility.Visible
    End Sub

    ''' <summary>What a sign-in does once VK has given the token: the messages page of that user.</summary>
    Private Async Function SignIn(accessToken As String, userId As String) As Task
        My.Settings.AccessToken = accessToken
        My.Settings.redirect_uri = ""
        Await OtherApi.LoadMyUser(userId)
        ' Navigation waits for LoadMyUser, so the messages page opens only after the user is
        ' loaded.
        OtherApi.MyWindow1.ContentSource = New Uri("Pages/PageMessage.xaml", UriKind.RelativeOrAbsolute)
    End Function

    Private Async Sub LoginButton_OnClick(sender As Object, e As RoutedEventArgs)
        ' The one client runs one request at a time, so a click while it runs is ignored.
        If _webClient?.IsBusy Then Return
        ErrorTextBlock.Visibility = Visibility.Collapsed
        If _webClient Is Nothing Then
            _webClient = New WebClient()
            _webClient.Encoding = Encoding.UTF8
            _webClient.Headers.Add(HttpRequestHeader.ContentType, "application/x-www-form-urlencoded")
            _webClient.Credentials = New NetworkCredential(LoginTextBox.Text, PasswordBox1.Password)
        End If


        ' The user name and password are URL-encoded so characters such as & or = cannot split the
        ' query; for example, a&b becomes a%26b.
        Dim url As String =
                String.Format(
                    "{0}/token?grant_type=password&client_id=YOUR_CLIENT_ID&client_secret=YOUR_CLIENT_SECRET&scope=8&test_redirect_uri=1&v=5.28&2fa_supported=1&username={1}&password={2}",
                    MicroVK.Api.Ex.ApiClients.ApiClient.CurrentClient.MicroVkApi.DomainOAuth, WebUtility.UrlEncode(LoginTextBox.Text),
                    WebUtility.UrlEncode(PasswordBox1.Password))
        ' Stays Nothing unless a WebException carries an HTTP reply, which the check after the Try
        ' reads.
        Dim response As HttpWebResponse = Nothing
        Dim responseText As String
        PlayerModernProgressRing.IsActive = True
        Try
            responseText = Await _webClient.DownloadStringTaskAsync(url)
            ' The reply is {"access_token":…,"expires_in":…,"user_id":…}.
            Dim reply As JObject = JObject.Parse(responseText)
            Await SignIn(reply("access_token").ToString(), reply("user_id").ToString())
        Catch responseException As WebException
            ' TryCast gives Nothing when the failure has no HTTP reply, such as a failed name
            ' lookup, and then the Unauthorized branch is skipped.
            response = TryCast(responseException.Response, HttpWebResponse)
            NetworkManager.AddError(responseException)
            ShowError(responseException.Message)
        End Try
        ' Reached both after success and after a caught WebException, so the ring stops in either
        ' case.
        PlayerModernProgressRing.IsActive = False
        If response IsNot Nothing AndAlso response.StatusCode = HttpStatusCode.Unauthorized Then
            Dim innerText As String = Await New StreamReader(response.GetResponseStream()).ReadToEndAsync()
            Dim vars As JObject = JObject.Parse(innerText)
            ' Only a need_validation error whose description contains "[2]" opens the dialog. The
            ' ?. operators let a reply that lacks either key skip the dialog instead of throwing.
            If vars("error")?.ToString() = "need_validation" AndAlso vars("error_description")?.ToString().Contains("[2]") = True Then
                Dim redirectUri = vars("redirect_uri").ToString()
                _authValidation = New AuthValidation(redirectUri)
                AddHandler _authValidation.OnMessage, AddressOf OnMessage
                ' ShowDialog returns only when the dialog closes, so the response is closed after
                ' validation ends.
                _authValidation.ShowDialog()
            End If
        End If
        ' Closing an error reply also closes its stream, which the reader above reads from.
        response?.Close()
    End Sub
End Class
