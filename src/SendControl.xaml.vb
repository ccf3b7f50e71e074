Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.MicroVKTypes

''' <summary>
''' The send box: text with smiles, attachments and forwarded messages, sent by its Type — a
''' message to the dialog UserId/ChatId, a comment (CommentSettings1), a wall post, or only the
''' text for a repost, which the repost dialog reads with GetText. Enter sends, Shift+Enter breaks
''' the line.
''' </summary>
Public Class SendControl
    Public Enum SendControlType
        Messages
        Wall
        Repost
        WallComment
    End Enum

    ''' <summary>The post a comment goes to, and the comment it answers (0 for none).</summary>
    Public Class CommentSettings
        Public Property OwnerId As Integer
        Public Property PostId As Integer
        Public Property ReplyToComment As Integer
        Public Property FromId As Integer
        Public Property FromName As String
    End Class

    ''' <summary>The send box the smile panel was last opened from; a picked smile goes there.</summary>
    Friend Shared ActiveSendControl As SendControl

    Public Event OnSend()

    Public Property CommentSettings1 As CommentSettings
    Public Property UserId As Integer
    Public Property ChatId As Integer

    ''' <summary>Ids of messages to forward with the next message, joined by commas.</summary>
    Public Property ForwardMessages As String
        Get
            Return _forwardMessages
        End Get
        Set(value As String)
            _forwardMessages = value
            ForwardTextBlock.Visibility = (Not value.IsNullOrEmpty()).ToVisibility()
        End Set
    End Property
    Private _forwardMessages As String = ""

    Private _type As SendControlType
    Public Property Type As SendControlType
        Get
            Return _type
        End Get
        Set(value As SendControlType)
            _type = value
            FileUploadControl1.Type = value
            VoiceMenuItem.Visibility = (value = SendControlType.Messages).ToVisibility()
        End Set
    End Property

    ''' <summary>The typed text, trimmed; clear empties the box.</summary>
    Public Function GetText(clear As Boolean) As String
        Dim text = New TextRange(SRichTextBox1.Document.ContentStart, SRichTextBox1.Document.ContentEnd).Text.Trim()
        If clear Then SRichTextBox1.Document.Blocks.Clear()
        Return text
    End Function

    ''' <summary>Puts text (a smile) at the caret.</summary>
    Public Sub InsertText(text As String)
        SRichTextBox1.CaretPosition.InsertTextInRun(text)
        SRichTextBox1.Focus()
    End Sub

    Private Async Sub SendButton1_OnClick(sender As Object, e As RoutedEventArgs)
        Await SendAsync()
    End Sub

    Private Async Sub SRichTextBox1_OnPreviewKeyDown(sender As Object, e As KeyEventArgs)
        If e.Key <> Key.Enter OrElse Keyboard.Modifiers.HasFlag(ModifierKeys.Shift) OrElse Type = SendControlType.Repost Then Return
        e.Handled = True
        Await SendAsync()
    End Sub

    Private Sub SRichTextBox1_OnGotFocus(sender As Object, e As RoutedEventArgs)
        ActiveSendControl = Me
    End Sub

    Private Async Function SendAsync() As Task
        If FileUploadControl1.IsLoadingAny() Then Return
        Dim text = GetText(False)
        Dim attachments = FileUploadControl1.GetAttachmentString()
        Dim voice = ""
        If VoiceRecorder1.Visibility = Visibility.Visible Then
            VoiceRecorder1.StopRecord()
            voice = VoiceRecorder1.File
        End If
        If text = "" AndAlso attachments = "" AndAlso ForwardMessages = "" AndAlso voice = "" Then Return
        Select Case Type
            Case SendControlType.Messages
                Await SendMessageAsync(text, attachments, voice)
            Case SendControlType.WallComment
                Dim settings = CommentSettings1
                If settings Is Nothing Then Return
                If Await ApiClient.CurrentClient.Wall.CreateComment(settings.OwnerId, settings.PostId, text, settings.ReplyToComment, attachments) Is Nothing Then Return
                CancelReply()
            Case SendControlType.Wall
                If Await ApiClient.CurrentClient.Wall.Post(text, attachments) Is Nothing Then Return
            Case SendControlType.Repost
                Return
        End Select
        GetText(True)
        FileUploadControl1.Clear()
        VoiceRecorder1.Close()
        RaiseEvent OnSend()
    End Function

    ''' <summary>
    ''' Sends to the dialog. The message itself comes back through the long poll; a failed one is
    ''' shown in the dialog with what it needs to be sent again; voice is a recording to send as a
    ''' voice message.
    ''' </summary>
    Private Async Function SendMessageAsync(text As String, attachments As String, voice As String) As Task
        Dim peerId = ApiHelper.GetPeerId(UserId, ChatId)
        Dim params = "peer_id=" & peerId
        Dim forward = ForwardMessages
        ForwardMessages = ""
        Dim reply = Await ApiClient.CurrentClient.Messages.Send(params, text, attachments, forward, "", voice)
        If reply Is Nothing Then
            ApiClient.CurrentManagers.MessagesManager.GetDialogForPeerId(peerId)?.items?.Add(New ApiTypes.message With {
                .text = text, .out = True, .from_id = If(OtherApi.MyUser?.id, 0), .peer_id = peerId, .chat_id = ChatId,
                .date = DateTimeOffset.Now.ToUnixTimeSeconds().ToString(), .IsError = True, .IsSuccessfulSending = False,
                .Tag = {{"params", params}, {"attachment", attachments}, {"forward_messages", forward}, {"audio_msg_file", voice}}.ToUrlParameter()})
            Return
        End If
        NotificationsManager.ShowNotify(New List(Of NotificationModel) From {New NotificationModel With {
            .type = NotificationType.MessageSendSuccessfully, .user_id = UserId, .chat_id = ChatId,
            .text = My.Resources.SendSuccessfully, .tag = ApiHelper.GetFragment(UserId, ChatId)}})
    End Function

    Private Sub AddAttachmentButton_OnClick(sender As Object, e As RoutedEventArgs)
        AddFiles(False)
    End Sub

    Private Sub AddDocumentMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        AddFiles(True)
    End Sub

    Private Sub AddFiles(isDoc As Boolean)
        Dim dialog As New Microsoft.Win32.OpenFileDialog With {.Multiselect = True}
        If Not isDoc Then dialog.Filter = "Изображения" & MicroVKConst.ImgFilters
        If dialog.ShowDialog() = True Then FileUploadControl1.AddFiles(dialog.FileNames, isDoc)
    End Sub

    Private Sub VoiceMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        VoiceRecorder1.Activate()
    End Sub

    Private Sub SendSettingButton_OnClick(sender As Object, e As RoutedEventArgs)
        SendSettingButton.ContextMenu.PlacementTarget = SendSettingButton
        SendSettingButton.ContextMenu.IsOpen = True
    End Sub

    Private Sub SmileButton_OnChecked(sender As Object, e As RoutedEventArgs)
        ActiveSendControl = Me
    End Sub

    Private Sub SmilePopup_OnClosed(sender As Object, e As EventArgs)
        SmileButton.IsChecked = False
    End Sub

    Private Sub CancelReplyButton_OnClick(sender As Object, e As RoutedEventArgs)
        CancelReply()
    End Sub

    Private Sub CancelReply()
        If CommentSettings1 IsNot Nothing Then CommentSettings1.ReplyToComment = 0
        CommentReplyGrid.Visibility = Visibility.Collapsed
    End Sub
End Class
