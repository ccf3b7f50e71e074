' Sends API calls as form-encoded POSTs and unwraps the JSON reply into the caller's type, turning
' server errors into notifications, token resets or a captcha retry. GetResponse turns a
' name/value table into a parameter string and hands it to VkPost. VkPost adds language, API
' version and token, posts to the API domain, and deserializes the reply. Failed calls and API
' errors yield Nothing rather than an exception. The module adds depth-first walks that flatten
' nested forwarded messages and wall attachments into a caller-supplied list.
Imports System.Collections.Generic
Imports System.Text
Imports System.Threading.Tasks
Imports System.Net
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports FirstFloor.ModernUI.Windows.Controls
Imports MicroVK.ApiTypes
Imports MicroVK.ApiTypes.ApiExtensions
Imports MicroVK.Api.Ex.ApiClients
Imports System.Runtime.CompilerServices

Namespace Api.Ex
Public Class MicroVkApi
    Inherits VkClientBase

    ''' <summary>
    ''' When empty, VkPost fills this from the saved settings on its next call, so a token set here
    ''' takes precedence over the stored one.
    ''' </summary>
    Public AccessToken As String = ""

    Private _domainApi As String
    Public Property DomainApi() As String
        Get
            If _domainApi.IsNullOrEmpty() Then
                _domainApi = "https://" + My.Settings.domainApi.Trim()
            End If

            Return _domainApi
        End Get
        Set(ByVal value As String)
            _domainApi = value
        End Set
    End Property

    Private _domainOAuth As String
    Public Property DomainOAuth() As String
        Get
            ' Same lazy build-and-cache rule as DomainApi, using the OAuth domain setting.
            If _domainOAuth.IsNullOrEmpty() Then
                _domainOAuth = "https://" + My.Settings.domainOAuth.Trim()
            End If

            Return _domainOAuth
        End Get
        Set(ByVal value As String)
            _domainOAuth = value
        End Set
    End Property


    ''' <summary>
    ''' Each row of args is a name/value pair, and each kept pair ends with "&amp;". For example
    ''' {{"user_id","1"},{"fields",""},{"","x=2"}} gives "user_id=1&amp;x=2&amp;", because the row
    ''' with an empty value is dropped.
    ''' </summary>
    <DebuggerStepThrough>
    Public Async Function GetResponse(Of T)(method As String, Optional args As String(,) = Nothing, Optional useServiceToken As Boolean = False, Optional timeout As Integer = Nothing) As Task(Of T)
        Dim parameters = ""

        If args IsNot Nothing Then
            For i As Integer = 0 To args.GetLength(0) - 1
                If Not args(i, 1).IsNullOrEmpty() Then
                    ' A row with an empty name contributes its value alone, so a ready-made
                    ' "key=value" fragment can be passed through.
                    If Not args(i, 0).IsNullOrEmpty() Then
                        parameters = $"{parameters & args(i, 0)}={args(i, 1)}&"
                    Else
                        parameters = $"{parameters & args(i, 1)}&"
                    End If
                End If
            Next
        End If

        ' No custom token is passed, so the token comes from AccessToken unless useServiceToken is
        ' set.
        Return Await VkPost(Of T)(method, parameters, "", useServiceToken, timeout)
    End Function

    ''' <summary>
    ''' Returns Nothing, the default of T, on any transport failure or API error, so callers must
    ''' check the result instead of catching.
    ''' </summary>
    <DebuggerStepThrough>
    Public Async Function VkPost(Of T)(method As String, Optional parameters As String = "", Optional customToken As String = "", Optional useServiceToken As Boolean = False, Optional timeout As Integer = 0) As Task(Of T)
        Dim responseText As String
' A captcha answer jumps back here and resends the request with a fresh client and the extended
' parameters.
Retry:
        Using client As New MyWebClient(timeout)
            client.Encoding = Encoding.UTF8
            client.Headers.Add(HttpRequestHeader.ContentType, "application/x-www-form-urlencoded")

            If AccessToken.Length = 0 Then
                If Not My.Settings.AccessToken.IsNullOrEmpty() Then
                    AccessToken = My.Settings.AccessToken
                End If
            End If

            Dim url = $"{DomainApi}/method/{method}"
            Dim token = ""
            If Not useServiceToken Then
                token = If(customToken = "", AccessToken, customToken)
            ElseIf useServiceToken Then
                token = "YOUR_SERVICE_TOKEN"
            End If

            ' The caller's parameters go first, and language, version and token are appended after
            ' them.
            Dim data = String.Format("{0}&lang={1}&v={2}&access_token={3}", parameters, ApiClient.Lang, MicroVKConst.ApiVersion, token)

            Try
                responseText = Await client.UploadStringTaskAsync(url, data)
            Catch ex As WebException
                NetworkManager.AddError(ex)
                Return Nothing
            Catch ex As Exception
                NetworkManager.AddError(ex)
                MetricaManager.ReportError(ex.Message, ex)
                Return Nothing
            End Try
        End Using

        If OtherApi.IsSendStatistic() Then MetricaManager.ReportEvent(method)

        ' The reply is wrapped in VKResponse so that either its error or its response member
        ' carries the outcome.
        Dim response = Await MyJsonConvert.DeserializeObjectAsync(Of VKResponse(Of T))(responseText)

        If response.error IsNot Nothing Then
            MetricaManager.ReportError("VKAPIError - " & method, New Exception(response.error.error_msg))

            Select Case response.error.error_code
                ' Code 5 wipes the saved token and restarts the app, except for apps.get* and
                ' execute.getConfig calls, which fail without forcing a new login.
                Case 5
                    If Not method.StartsWith("apps.get", StringComparison.Ordinal) AndAlso Not method.StartsWith("execute.getConfig", StringComparison.Ordinal) Then
                        My.Settings.AccessToken = ""
                        My.Settings.Save()
                        OtherApi.Restart()
                    End If
                Case 14
                    ' The flag stops a second dialog from opening while one is already shown. In
                    ' that case the error falls through, and Nothing is returned.
                    If Not OtherApi.IsCaptchaShow Then
                        Dim captchaKey = ShowCaptcha(response.error.captcha_img)
                        parameters = parameters & "&captcha_sid=" & response.error.captcha_sid & "&captcha_key=" & captchaKey
                        GoTo Retry
                    End If
                ' Code 17 stores the server's redirect_uri before clearing the token and
                ' restarting. apps.get* calls are again exempt.
                Case 17
                    If Not method.StartsWith("apps.get", StringComparison.Ordinal) Then
                        OtherApi.ShowMicroVkNot("MicroVK - VKAPI", My.Resources.ApiError17 & " (" & method & ")")
                        My.Settings.redirect_uri = response.error.redirect_uri
                        My.Settings.AccessToken = ""
                        My.Settings.Save()
                        OtherApi.Restart()
                    End If
                Case Else
                    ' Other codes look up a localized text by name, for example code 6 maps to
                    ' resource "ApiError6", and fall back to the server's error_msg when no such
                    ' resource exists.
                    Dim errorText = My.Resources.ResourceManager.GetString("ApiError" & CStr(response.error.error_code))
                    If Not errorText.IsNullOrEmpty() Then
                        OtherApi.ShowMicroVkNot("MicroVK - VKAPI", errorText & " (" & method & ")")
                    Else
                        OtherApi.ShowMicroVkNot("MicroVK - VKAPI", response.error.error_msg & " (" & method & ")")
                    End If
            End Select

            Return Nothing
        End If

        Return response.response
    End Function

    ''' <summary>
    ''' Shows the captcha image in a dialog and returns what the user typed. It is kept out of
    ''' VkPost so that the request path holds no window objects of its own.
    ''' </summary>
    Private Shared Function ShowCaptcha(captchaImg As String) As String
        ' The flag stays set while the modal dialog blocks, which is what VkPost checks to avoid
        ' stacking captcha prompts.
        OtherApi.IsCaptchaShow = True
        Dim captchaPanel As New StackPanel()
        Dim captchaText As New TextBox()
        captchaPanel.Children.Add(New Image With {
            .Source = New BitmapImage(New Uri(captchaImg)),
            .Stretch = Stretch.Uniform,
            .Width = 130,
            .Height = 50,
            .HorizontalAlignment = System.Windows.HorizontalAlignment.Left
        })
        captchaPanel.Children.Add(captchaText)
        Dim dialog As New ModernDialog With {
            .Title = My.Resources.ApiError14,
            .Content = captchaPanel
        }
        dialog.ShowDialog()
        OtherApi.IsCaptchaShow = False
        ' The typed text is returned however the dialog was closed, so an empty answer is still
        ' sent on retry.
        Return captchaText.Text
    End Function

End Class

Module VKExtension

    ''' <summary>
    ''' Uses an explicit stack instead of recursion. The root is added first, and each message's
    ''' forwards are pushed in order, so siblings come out last-first. A Nothing root is added as
    ''' Nothing and stops there. result must already exist, because the method only appends to it.
    ''' </summary>
    <Extension()>
    Public Sub FwdMessagesDescendants(root As message, ByRef result As List(Of message))
        Dim stack As New Stack(Of message)(New message() {root})

        While stack.Any()
            Dim next_ As message = stack.Pop()
            result.Add(next_)

            ' ReSharper disable once ConditionIsAlwaysTrueOrFalse
            If next_?.fwd_messages IsNot Nothing Then
                For Each child As fwd_message In next_.fwd_messages
                    stack.Push(child)
                Next
            End If
        End While
    End Sub

    ''' <summary>
    ''' Same traversal as above, descending only through the attachments of a wall attachment.
    ''' </summary>
    <Extension()>
    Public Sub AttachmentsDescendants(root As attachment, ByRef result As List(Of attachment))
        Dim stack As New Stack(Of attachment)(New attachment() {root})

        While stack.Any()
            Dim next_ As attachment = stack.Pop()
            result.Add(next_)

            ' ReSharper disable once ConditionIsAlwaysTrueOrFalse
            If next_?.wall?.attachments IsNot Nothing Then
                For Each child As attachment In next_.wall.attachments
                    stack.Push(child)
                Next
            End If
        End While
    End Sub

End Module
End Namespace
