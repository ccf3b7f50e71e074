Imports System.Windows.Input
Imports MicroVK.ApiTypes

Namespace Command
''' <summary>
''' Plays a voice message (a document's audio_msg) in the player window as a one-track list.
''' </summary>
Class PlayAudioMsgCommand
    Implements ICommand
    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        Dim audioMsg = TryCast(parameter, audio_msg)
        If audioMsg Is Nothing Then Return
        WindowPlayer.Play({New audio With {.url = audioMsg.link_mp3, .isAudioMsg = True}}, False)
    End Sub
End Class
End Namespace
