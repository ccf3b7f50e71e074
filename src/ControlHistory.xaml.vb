' When initialized, downloads releasenotes.txt as UTF-8 text and replaces the rich text box
' content with that text as a single paragraph.
Imports System.Net
Imports System.Windows.Documents
Public Class ControlHistory

    Private Async Sub ControlHistory_OnInitialized(sender As Object, e As EventArgs)
        Using webClient = New WebClient()
            webClient.Encoding = System.Text.Encoding.UTF8
            Dim changelog As String = Await webClient.DownloadStringTaskAsync("releasenotes.txt")
            RichTextBox1.Document.Blocks.Clear()
            RichTextBox1.Document.Blocks.Add(New Paragraph(New Run(changelog)))
        End Using

    End Sub

End Class
