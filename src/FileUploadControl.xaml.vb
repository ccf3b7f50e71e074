' Queues up to ten chosen files and uploads them one at a time through a single WebClient, turning
' each into a photo or doc attachment string. AddFiles fills the list and calls UploadImage, which
' fetches and caches an upload server URL for each kind, starts the first unfinished file and
' returns. The completion handler saves the upload through the API, stores the attachment and
' calls UploadImage again, so each finished upload starts the next. _currentFile links the
' client's events to the item being sent, and callers read results through GetAttachmentString and
' GetFilesCount.
Imports System.Collections.ObjectModel
Imports System.Net
Imports System.Windows
Imports System.Windows.Controls
Imports MicroVK.Api.Ex
Imports MicroVK.MicroVKTypes

Public NotInheritable Class FileUploadControl
    ''' <summary>
    ''' Chooses the upload and save endpoints; while no photo URL is cached, a type other than
    ''' Messages, Wall, Repost or WallComment gets no photo server, so photo files are marked as
    ''' errors.
    ''' </summary>
    Public Type As SendControl.SendControlType

    ''' <summary>
    ''' The item the shared client is sending; progress and completion events write to it, so it is
    ''' set before each UploadFileAsync.
    ''' </summary>
    Private _currentFile As UploadFileInfo
    ReadOnly _files As New ObservableCollection(Of UploadFileInfo)()
    Public Property Attachments As New List(Of String)

    Private _webClient1 As WebClient
    ''' <summary>
    ''' Upload URLs are cached per kind after the first server request; Clear empties them so the
    ''' next upload asks again.
    ''' </summary>
    Private _uploadPhotoUrl As String
    Private _uploadDocUrl As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub AddFiles(fileNames As String(), Optional isDoc As Boolean = False)
        For Each fileName In fileNames
            ' The cap counts files already listed, so adding 4 files to a list of 8 keeps 2 and
            ' shows the notice twice.
            If _files.Count < 10 Then
                _files.Add(New UploadFileInfo With {.Path = fileName, .IsDoc = isDoc})
            Else
                OtherApi.ShowMicroVkNot(My.Resources.AttachmentError1, My.Resources.AttachmentError2)
            End If
        Next
        FilesListBox.ItemsSource = _files
        UpdateVisibility()
        ' If an upload is running, UploadImage returns at once and the new files wait until the
        ' completion handler reaches them.
        UploadImage()
    End Sub

    Public Sub UpdateVisibility()
        If _files.Count > 0 Then
            Visibility = Visibility.Visible
        Else
            Visibility = Visibility.Collapsed
            ' With no files left, any running upload is cancelled (there is none before the first).
            _webClient1?.CancelAsync()
        End If
        ' The delay option is offered only for messages.
        delaySendingCheckBox1.Visibility = If(Type = SendControl.SendControlType.Messages, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub webClient1_UploadProgressChanged(sender As Object, e As UploadProgressChangedEventArgs)
        ' Sending 500 of 2000 bytes gives 25; a full send is held at 99 because saving the file
        ' through the API may still fail.
        Dim percentComplete = CInt((CDbl(e.BytesSent) / CDbl(e.TotalBytesToSend)) * 100.0)
        If percentComplete = 100 Then
            percentComplete = 99
        End If
        _currentFile.ProgressValue = percentComplete
    End Sub

    Public Function GetAttachmentString() As String
        ' Joins every listed file's attachment, including empty ones from failed saves, for
        ' example "photo5_7,doc5_9"; a checked delay box sends none.
        Return If(delaySendingCheckBox1.IsChecked, "", String.Join(",", _files.Select(Function(info) info.Attachment)))
    End Function

    Public Function GetFilesCount() As Integer
        ' IsDone is set on every finished upload, including failed and cancelled ones, so this
        ' counts uploads that ended, not successes.
        Return If(delaySendingCheckBox1.IsChecked, 0, _files.AsEnumerable.Count(Function(info) info.IsDone))
    End Function

    Private Sub RemoveButton1_OnClick(sender As Object, e As RoutedEventArgs)
        Dim currentFile = CType(DirectCast(sender, Button).DataContext, UploadFileInfo)
        ' Cancelling the active upload raises completion with Cancelled, which moves the queue on
        ' to the next file.
        If currentFile.Equals(_currentFile) Then
            _webClient1.CancelAsync()
        End If
        _files.Remove(currentFile)
        UpdateVisibility()
    End Sub

    Friend Sub Clear()
        _uploadDocUrl = ""
        _uploadPhotoUrl = ""
        _files.Clear()
        Attachments.Clear()
        Visibility = Visibility.Collapsed
    End Sub

    Public Function IsLoadingAny() As Boolean
        Return _files.Any(Function(info) info.IsLoading)
    End Function


    Public Async Sub UploadImage()
        If _webClient1 Is Nothing Then
            _webClient1 = New WebClient()
            AddHandler _webClient1.UploadFileCompleted, AddressOf webClient1_UploadFileCompleted
            AddHandler _webClient1.UploadProgressChanged, AddressOf webClient1_UploadProgressChanged
        End If
        ' Only one upload runs at a time; the completion handler calls back here to start the
        ' next.
        If _webClient1.IsBusy Then Return
        If Attachments Is Nothing Then
            Attachments = New List(Of String)
        End If
        ' Walks the list in order and starts at most one upload per call, skipping finished files.
        For Each fileInfo As UploadFileInfo In FilesListBox.Items
            If fileInfo.IsLoading AndAlso fileInfo.IsError Then
                Exit For
            Else
                If fileInfo.IsDone Then
                    Continue For
                End If

                Dim uploadServer As ApiTypes.UploadServer = Nothing
                ' A server is requested only while no URL is cached for this kind; a failed
                ' request marks the file as an error.
                If fileInfo.IsDoc AndAlso MyExtension.IsNullOrEmpty(_uploadDocUrl) Then
                    uploadServer = Await ApiClients.ApiClient.CurrentClient.Docs.GetWallUploadServer()
                    If uploadServer IsNot Nothing Then
                        _uploadDocUrl = uploadServer.upload_url
                    Else
                        fileInfo.IsError = True
                    End If
                ElseIf Not fileInfo.IsDoc AndAlso MyExtension.IsNullOrEmpty(_uploadPhotoUrl) Then
                    If Type = SendControl.SendControlType.Messages Then
                        uploadServer = Await ApiClients.ApiClient.CurrentClient.Photos.GetMessagesUploadServer()
                    ElseIf Type = SendControl.SendControlType.Wall OrElse Type = SendControl.SendControlType.Repost OrElse Type = SendControl.SendControlType.WallComment Then
                        uploadServer = Await ApiClients.ApiClient.CurrentClient.Photos.GetWallUploadServer()
                    End If
                    If uploadServer IsNot Nothing Then
                        _uploadPhotoUrl = uploadServer.upload_url
                    Else
                        fileInfo.IsError = True
                    End If
                End If
                ' An erroring file ends the walk before any upload starts, so later files wait for
                ' another call.
                If fileInfo.IsError Then
                    Exit For
                End If
                Dim url As String = If(fileInfo.IsDoc, _uploadDocUrl, _uploadPhotoUrl)
                _currentFile = fileInfo
                fileInfo.IsLoading = True

                _webClient1.UploadFileAsync(New Uri(url), fileInfo.Path)
                Exit For
            End If
        Next
    End Sub

    Private Async Sub webClient1_UploadFileCompleted(sender As Object, e As UploadFileCompletedEventArgs)
        ' Marked done before the outcome is known, so failed and cancelled files are skipped by
        ' later walks.
        _currentFile.IsLoading = False
        _currentFile.IsDone = True
        If e.Cancelled Then
            UploadImage()
            Return
        End If
        If e.Error Is Nothing Then
            ' The upload reply is decoded as UTF-8 and parsed as JSON.
            Dim response = Await MyJsonConvert.DeserializeObjectAsync(Of ApiTypes.ResponseUploadServer)(System.Text.Encoding.UTF8.GetString(e.Result))
            ' An unreadable reply fails this file, and the queue goes on.
            If response Is Nothing Then
                _currentFile.IsError = True
                UploadImage()
                Return
            End If
            If response.error?.Length > 0 Then
                _currentFile.IsError = True
                _currentFile.ErrorMessage = response.error

                UploadImage()
                Return
            End If

            Dim attachment = ""
            If _currentFile.IsDoc Then
                Dim docs = Await ApiClients.ApiClient.CurrentClient.Docs.Save(response.file, "", "")
                Dim doc = docs?.FirstOrDefault()
                If doc IsNot Nothing Then
                    ' Attachment ids are the kind, the owner id, an underscore and the item id:
                    ' owner 5 and id 9 give "doc5_9".
                    attachment = "doc" & doc.owner_id & "_" & doc.id
                    _currentFile.Name = doc.title
                End If
            Else
                Dim savedFile As ApiTypes.photo = Nothing
                If Type = SendControl.SendControlType.Messages Then
                    Dim photos = Await ApiClients.ApiClient.CurrentClient.Photos.SaveMessagesPhoto(response)
                    savedFile = photos?.FirstOrDefault()
                ElseIf Type = SendControl.SendControlType.Wall OrElse Type = SendControl.SendControlType.Repost OrElse Type = SendControl.SendControlType.WallComment Then
                    Dim photos = Await ApiClients.ApiClient.CurrentClient.Photos.SaveWallPhoto(response, "")
                    savedFile = photos?.FirstOrDefault()
                End If
                If savedFile IsNot Nothing Then
                    attachment = "photo" & savedFile.owner_id & "_" & savedFile.id
                End If
            End If


            ' Stays empty when the save returns no item, yet the file still counts as done.
            _currentFile.Attachment = attachment

        Else
            If e.Error IsNot Nothing Then
                ' Transfer failures are passed to NetworkManager before the file is marked as an
                ' error.
                NetworkManager.AddError(e.Error)
            End If
            _currentFile.IsError = True
        End If
        ' Every non-cancelled outcome ends here, so the queue always moves on to the next
        ' unfinished file.
        UploadImage()
    End Sub

End Class
