' Plays the document or video of a bound attachment in a looping media element, first fetching it
' into the temp folder unless a finished copy is already there. Loading and each DataContext
' change run the same setup. Setup picks a file name and source URL, then either plays the cached
' file or starts a download. The download shows its progress, and its completion renames the file
' and starts playback. The file name field is shared by setup, completion and reload.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Windows.Threading
Imports MicroVK.ApiTypes

Public NotInheritable Class MediaViewerControl
    Dim _attachment As attachment
    Dim _webClient As WebClient
    Dim _fileName As String

    Private Sub MediaViewerControl_OnLoaded(sender As Object, e As RoutedEventArgs)
        Dim newAttachment As attachment = TryCast(DataContext, ApiTypes.attachment)
        ' Skips the work when the same attachment is bound again; a Nothing context falls through
        ' and clears the stored attachment.
        If newAttachment IsNot Nothing AndAlso newAttachment.Equals(_attachment) Then Return
        StatusTextBlock.Visibility = Visibility.Visible
        PreviewImage.Visibility = Visibility.Visible
        _attachment = TryCast(DataContext, ApiTypes.attachment)
        If _attachment Is Nothing Then Return

        ' One WebClient is reused while it is free. A transfer still running is cancelled, and the
        ' next one gets a new client, because a busy one refuses to start another.
        If _webClient Is Nothing OrElse _webClient.IsBusy Then
            _webClient?.CancelAsync()
            _webClient = New WebClient()
            AddHandler _webClient.DownloadProgressChanged, AddressOf _webClient_DownloadProgressChanged
            AddHandler _webClient.DownloadFileCompleted, AddressOf _webClient_DownloadFileCompleted
        End If
        ' The small photo stands in as a preview while the file is fetched.
        If Not IsNullOrEmpty(_attachment.doc.photo_130) Then PreviewImage.Source = New BitmapImage(New Uri(_attachment.doc.photo_130))
        Dim srcUrl As String
        ' Documents without a video preview are saved under their cleaned title from the main URL;
        ' otherwise the preview video is fetched and saved as mp4.
        If _attachment.doc.preview?.video Is Nothing Then
            _fileName = Path.Combine(Path.GetTempPath(), CleanFileName(_attachment.doc.title))
            srcUrl = _attachment.doc.url
        Else
            ' The last four characters of the title are replaced: a title "cat.gif" of length 7
            ' keeps "cat" and becomes "cat.mp4"; titles under four characters clamp to an empty
            ' base.
            _fileName = Path.Combine(Path.GetTempPath(), CleanFileName(_attachment.doc.title).Substring(0, ClampMin(_attachment.doc.title.Length - 4, 0)) + ".mp4")
            srcUrl = _attachment.doc.preview.video.src
        End If
        If File.Exists(_fileName) Then
            UpdateMediaElement()
        Else
            ' Downloading to a ".tmp" name means File.Exists above only ever finds finished files.
            ' The file name goes with the transfer, so its completion can tell whose it is.
            _webClient.DownloadFileAsync(New Uri(srcUrl), _fileName + ".tmp", _fileName)
            PreviewImage.Visibility = Visibility.Visible
        End If

    End Sub

    Private Sub _webClient_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs)
        ' A cancelled transfer, or one that ended after the view moved to another file, was for
        ' another attachment or for a view that has gone.
        If e.Cancelled OrElse Not _fileName.Equals(e.UserState) Then Return
        ' Any file already at the final name is replaced; File.Delete ignores a missing file.
        If File.Exists(_fileName + ".tmp") Then
            File.Delete(_fileName)
            File.Move(_fileName + ".tmp", _fileName)
        End If
        ' Errors go to the shared network error list, and playback is still attempted either way.
        If e.Error IsNot Nothing Then NetworkManager.AddError(e.Error)
        UpdateMediaElement()
    End Sub

    Private Sub UpdateMediaElement()
        ' Hides every overlay, including an earlier error, before playing the local file at
        ' _fileName.
        ErrorGrid.Visibility = Visibility.Hidden
        StatusTextBlock.Visibility = Visibility.Hidden
        PreviewImage.Visibility = Visibility.Hidden
        MediaElement1.Source = New Uri(_fileName)
        MediaElement1.Play()
    End Sub

    Private Sub _webClient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        StatusTextBlock.Visibility = Visibility.Visible
        ' Received and total byte counts are formatted by SizeSuffix, followed by the percentage
        ' in brackets.
        StatusTextBlock.Text = $"{SizeSuffix(e.BytesReceived, 1)}/{SizeSuffix(e.TotalBytesToReceive, 1)}({e.ProgressPercentage}%)"

    End Sub

    Private Sub MediaViewerControl_OnUnloaded(sender As Object, e As RoutedEventArgs)
        ' Cancelling makes the completion handler see Cancelled, so the partial .tmp file is
        ' neither renamed nor played.
        If _webClient IsNot Nothing AndAlso _webClient.IsBusy Then
            _webClient.CancelAsync()
        End If
    End Sub

    Private Sub MediaElement1_OnMediaEnded(sender As Object, e As RoutedEventArgs)
        ' Rewinding and replaying on end makes every clip loop.
        MediaElement1.Position = TimeSpan.Zero
        MediaElement1.Play()
    End Sub

    Private Sub MediaViewerControl_OnDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' A new DataContext reruns the whole setup; the equality check there stops a repeat for
        ' the same attachment.
        MediaViewerControl_OnLoaded(Nothing, Nothing)
    End Sub

    Private Sub MediaElement1_OnMediaFailed(sender As Object, e As ExceptionRoutedEventArgs)
        ErrorGrid.Visibility = Visibility.Visible

        ErrorText.Text = e.ErrorException.Message
    End Sub

    Private Sub ReloadButton_OnClick(sender As Object, e As RoutedEventArgs)
        ' Deleting the cached file forces a fresh download, and clearing _attachment gets past the
        ' same-attachment check so setup runs again.
        File.Delete(_fileName)
        _attachment = Nothing
        MediaElement1.Source = Nothing
        ErrorGrid.Visibility = Visibility.Hidden
        MediaViewerControl_OnLoaded(Nothing, Nothing)
    End Sub
End Class
