''' <summary>A dialog in a window of its own beside the main window (My.Windows.FloatDialogWindow).</summary>
Public Class FloatDialogWindow
    Inherits Window

    ''' <summary>Shows the dialog (its messages and send box) in this window.</summary>
    Public Sub Open(userId As Integer, chatId As Integer, startMessageId As String, forwardMessages As String)
        Dim view As New DialogView(userId, chatId, startMessageId)
        If Not forwardMessages.IsNullOrEmpty() Then view.SendControl1.ForwardMessages = forwardMessages.TrimEnd(","c)
        Title = New Converter.ConverterNameGet().Convert(If(chatId > 0, 0, userId), GetType(String), Nothing, Nothing).ToString()
        Width = 420
        Height = 560
        Content = view
        Show()
        Activate()
    End Sub
End Class
