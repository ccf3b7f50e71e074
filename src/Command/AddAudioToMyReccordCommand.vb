' Command that adds the track passed as its parameter to the current user's audio list through the
' shared API client, then shows a notification naming the track.
Imports System.Windows.Input
Imports FirstFloor.ModernUI.Presentation
Imports MicroVK.ApiTypes

Namespace Command
Class AddAudioToMyReccordCommand
    Implements ICommand
    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function
    
    Public Async Sub Execute(parameter As Object) Implements ICommand.Execute
        Dim au = TryCast(parameter, audio)
        ' Parameters that are not an audio item are ignored, so nothing is added or shown.
        If au Is Nothing Then Exit Sub
        Await Api.Ex.ApiClients.ApiClient.CurrentClient.Audio.Add(au.id.ToString(), au.owner_id.ToString())
        OtherApi.ShowMicroVkNot(au.artist & "-" & au.title, My.Resources.addToYourAudio)
    End Sub
End Class
End Namespace
