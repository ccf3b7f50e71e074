Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' The messages page.
''' </summary>
Public Class PageMessage
    ''' <summary>
    ''' Shows text as the status line of the open dialog when it is the given peer's; an empty text
    ''' shows the peer's last activity.
    ''' </summary>
    Public Sub UpdateStatus(user_id As Integer, chat_id As Integer, text As String)
        Dim tab = TryCast(ApiClient.CurrentManagers.MessagesManager.DialogsTabControl?.SelectedItem, MyTabItem)
        If tab Is Nothing OrElse tab.Description <> ApiHelper.GetFragment(user_id, chat_id) Then Return
        StatusTextBlock.Text = If(text.IsNullOrEmpty(), New Converter.LastActivityToStringConverter().Convert(tab, GetType(String), Nothing, Nothing)?.ToString(), text)
    End Sub
End Class
