' Command that opens the audio page in the main window, aimed at a track passed as its parameter,
' and then brings that window forward.
Imports System.Windows
Imports System.Windows.Input
Imports MicroVK.ApiTypes
Imports MicroVK.Managers.MessagesManager

Namespace Command
Class ShowAudioRecomendationsCommand
    Implements ICommand

    Public Event CanExecuteChanged(sender As Object, e As EventArgs) Implements ICommand.CanExecuteChanged
    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        Dim au = TryCast(parameter, audio)
        If au Is Nothing Then Return
        ' The fragment carries owner id then track id, so owner 5 and track 12 give
        ' "/Pages/PageAudio.xaml#target_audio=5_12".
        MyWindow1.ContentSource = New System.Uri("/Pages/PageAudio.xaml#target_audio=" & au.owner_id & "_" & au.id, UriKind.RelativeOrAbsolute)
        Call New ShowWindowCommand().Execute(Nothing)
    End Sub
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function
End Class

End Namespace
