Imports System.Globalization
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>
''' Program-wide state and actions: the main window, the signed-in user, notices, and the text
''' helpers the views share.
''' </summary>
Public Module OtherApi
    Public MyWindow1 As MainWindow

    ''' <summary>The signed-in user, once users.get has answered.</summary>
    Public MyUser As user

    ''' <summary>
    ''' Loads the signed-in user with photo_50 into MyUser (users.get); an empty id asks for the
    ''' token's own user.
    ''' </summary>
    Public Async Function LoadMyUser(Optional userId As String = "") As Task
        MyUser = (Await ApiClient.CurrentClient.Users.Get(userId, "photo_50"))?.FirstOrDefault()
    End Function

    ''' <summary>The audio player the media keys drive, or Nothing while none plays (WindowPlayer).</summary>
    Public BassPlayer1 As BassPlayer

    ''' <summary>True while the captcha dialog is open, so a second captcha request waits for none.</summary>
    Public IsCaptchaShow As Boolean

    Public Sub Restart()
        DeploymentManager.RestartApp()
    End Sub

    Public Sub Shutdown()
        Application.Current.Shutdown()
    End Sub

    ''' <summary>Usage statistics are sent by release builds only.</summary>
    Public Function IsSendStatistic() As Boolean
        Return Not MicroVKConst.IsDebug
    End Function

    ''' <summary>Shows the program's own pop-up notice.</summary>
    Public Sub ShowMicroVkNot(title As String, text As String)
        NotificationsManager.AddNotification(New ControlNotificationMicroVk(), title, text)
    End Sub

    ''' <summary>The attachment's kind in words, e.g. "Фотография".</summary>
    Public Function AttachmentToString(attachment As attachment) As String
        Return attachment.type.Translate()
    End Function

    ''' <summary>
    ''' A Unix time as people read it: "сегодня в 14:05", "вчера в 09:30" or "3 мар в 18:00";
    ''' an empty or unreadable value gives "".
    ''' </summary>
    Public Function DataToString(unixTime As String) As String
        Dim seconds As Long
        If Not Long.TryParse(unixTime, seconds) OrElse seconds <= 0 Then Return ""
        Dim time = DateTimeOffset.FromUnixTimeSeconds(seconds).LocalDateTime
        Dim culture = CultureInfo.GetCultureInfo("ru-RU")
        If time.Date = Now.Date Then Return "сегодня в " & time.ToString("HH:mm", culture)
        If time.Date = Now.Date.AddDays(-1) Then Return "вчера в " & time.ToString("HH:mm", culture)
        Return time.ToString(If(time.Year = Now.Year, "d MMM в HH:mm", "d MMM yyyy в HH:mm"), culture)
    End Function

    ''' <summary>
    ''' Picks the gendered form in a text that writes the feminine ending in brackets, as
    ''' "был(а)": sex 1 (female) gives "была", 2 (male) "был", and any other value keeps both.
    ''' </summary>
    Public Function SexToString(text As String, sex As Integer) As String
        Select Case sex
            Case 1 : Return text.Replace("(а)", "а")
            Case 2 : Return text.Replace("(а)", "")
            Case Else : Return text
        End Select
    End Function

    ''' <summary>
    ''' The emoji whose code points a smile's file is named after, in hex joined by "-", e.g.
    ''' "1f1f7-1f1fa".
    ''' </summary>
    Public Function GetVkSmile(code As String) As String
        Return String.Concat(code.Split("-"c).Select(Function(part) Char.ConvertFromUtf32(Convert.ToInt32(part, 16))))
    End Function

    ''' <summary>Sets the status line of the messages page for a dialog (see PageMessage.UpdateStatus).</summary>
    Public Sub UpdatePageMessageStatus(user_id As Integer, chat_id As Integer, text As String)
        TryCast(MyWindow1?.ContentFrame.Content, PageMessage)?.UpdateStatus(user_id, chat_id, text)
    End Sub

    ''' <summary>
    ''' Puts the message colours of the dialog style settings into the application resources under
    ''' the settings' names (dsColor, dsFontColor, dsColorOut, dsFontColorOut): the light ones for
    ''' themes 0 and 2, the ones named …Dark for the dark themes 1 and 3.
    ''' </summary>
    Public Sub UpdateTheme()
        Dim suffix = If(My.Settings.Theme Mod 2 = 1, "Dark", "")
        For Each name In {"dsColor", "dsFontColor", "dsColorOut", "dsFontColorOut"}
            Application.Current.Resources(name) = New SolidColorBrush(CType(ColorConverter.ConvertFromString(My.Settings(name & suffix).ToString()), Color))
        Next
    End Sub

    ''' <summary>
    ''' A pick in the smile panel: a smile goes into the send box the panel was opened from and to
    ''' the front of the recent smiles; a sticker is sent to that send box's dialog.
    ''' </summary>
    Public Async Sub ListBox1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim list = DirectCast(sender, ListBox)
        Dim picked = list.SelectedItem
        If picked Is Nothing Then Return
        list.SelectedItem = Nothing
        Dim target = SendControl.ActiveSendControl
        Dim smile = TryCast(picked, String)
        If smile IsNot Nothing Then
            target?.InsertText(smile)
            Dim recent = OtherLib.SettingSystem.RecentSmiles
            recent.Remove(smile)
            recent.Insert(0, smile)
            MicroVKSetting.SaveSettings("RecentSmiles", recent.ToList())
        ElseIf target IsNot Nothing AndAlso TypeOf picked Is sticker Then
            Dim peer = "peer_id=" & Api.Ex.ApiHelper.GetPeerId(target.UserId, target.ChatId) & "&sticker_id=" & DirectCast(picked, sticker).sticker_id
            Await ApiClient.CurrentClient.Messages.Send(peer, "", "", "", "", "")
        End If
    End Sub

    Public Function IsWindowsNotActive() As Boolean
        Return MyWindow1 Is Nothing OrElse Not MyWindow1.IsActive
    End Function

    ''' <summary>
    ''' The key of the dialog open on the messages page, "c5" for chat 5 or "123" for user 123;
    ''' "" when none is open.
    ''' </summary>
    Public ReadOnly Property ActiveDialogKey As String
        Get
            Dim tab = TryCast(ApiClient.CurrentManagers.MessagesManager.DialogsTabControl?.SelectedItem, MyTabItem)
            If tab Is Nothing Then Return ""
            Dim chatId = tab.Description.GetIntParameter("chat_id")
            Return If(chatId > 0, "c" & chatId, tab.Description.GetIntParameter("user_id").ToString)
        End Get
    End Property
End Module
