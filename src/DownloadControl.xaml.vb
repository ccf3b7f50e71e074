Imports System.ComponentModel
Imports System.Net
Imports FirstFloor.ModernUI.Presentation
Imports FirstFloor.ModernUI.Windows.Controls
''' <summary>
''' Saves Url to a file the user picks, offering FileName (or the address's own name), and shows
''' the progress; closing the dialog stops the download.
''' </summary>
Public NotInheritable Class DownloadControl
    Inherits ModernDialog
    Public Property Url As String
    Public Property FileName As String

    ''' <summary>
    ''' One client serves the whole dialog; its progress and completion handlers are attached once,
    ''' in the constructor.
    ''' </summary>
    Private ReadOnly _webClient As New WebClient()

    Public Sub New()
        InitializeComponent()
        AddHandler _webClient.DownloadProgressChanged, AddressOf WebClient_DownloadProgressChanged
        AddHandler _webClient.DownloadFileCompleted, AddressOf WebClient_DownloadFileCompleted
    End Sub

    Private Sub DownloadControl_OnLoaded(sender As Object, e As RoutedEventArgs)
        ' New Uri throws if Url is Nothing or not an absolute address, so nothing opens for a bad
        ' address.
        Dim source = New Uri(Url)
        Dim dialog As New Microsoft.Win32.SaveFileDialog With {
            .FileName = CleanFileName(If(IsNullOrEmpty(FileName), IO.Path.GetFileName(source.LocalPath), IO.Path.GetFileName(FileName)))}
        ' Cancelling the file picker closes this dialog without starting any download.
        If dialog.ShowDialog(Me) <> True Then
            Close()
            Return
        End If
        FileNameTextBlock.Text = dialog.SafeFileName
        _webClient.DownloadFileAsync(source, dialog.FileName)
    End Sub

    Private Sub WebClient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        DownloadProgressBar.Value = e.ProgressPercentage
        StatusTextBlock.Text = $"{SizeSuffix(e.BytesReceived, 1)}/{SizeSuffix(e.TotalBytesToReceive, 1)}"
    End Sub

    Private Sub WebClient_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs)
        ' Cancellation comes only from closing the dialog, so the status is left untouched.
        If e.Cancelled Then Return
        If e.Error IsNot Nothing Then
            ' An error is both reported to NetworkManager and shown in place of the size text.
            NetworkManager.AddError(e.Error)
            StatusTextBlock.Text = e.Error.Message
        Else
            DownloadProgressBar.Value = 100
            StatusTextBlock.Text = "Сохранено"
        End If
    End Sub

    Private Sub DownloadControl_OnClosed(sender As Object, e As EventArgs)
        ' CancelAsync raises DownloadFileCompleted with Cancelled set, which the completion
        ' handler ignores.
        If _webClient.IsBusy Then _webClient.CancelAsync()
    End Sub
End Class
