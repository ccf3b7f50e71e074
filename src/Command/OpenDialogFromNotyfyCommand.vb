Imports System.Windows
Imports System.Windows.Input
Imports MicroVK.MicroVKTypes
Imports MicroVK.Managers.MessagesManager

Namespace Command
Class OpenDialogFromNotyfyCommand
    Implements ICommand

    Public Event CanExecuteChanged(sender As Object, e As EventArgs) Implements ICommand.CanExecuteChanged
    ''' <summary>
    ''' Ignores any parameter that is not a NotificationModel; otherwise opens that user's chat, then
    ''' restores, shows and activates the main window.
    ''' </summary>
    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        Dim notification = TryCast(parameter, NotificationModel)
        If notification Is Nothing Then Return
        Api.Ex.ApiClients.ApiClient.CurrentManagers.MessagesManager.OpenDialog(notification.user_id, notification.chat_id, "", "", 0)
        Call New ShowWindowCommand().Execute(Nothing)
    End Sub
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function
End Class

End Namespace
