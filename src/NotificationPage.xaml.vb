' Shows preview notifications: each button's Tag chooses a notification type, the handler builds a
' sample NotificationModel for it, and NotificationsManager displays it.
Imports System.Windows
Imports System.Windows.Controls

Public NotInheritable Class NotificationPage

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim notification As MicroVKTypes.NotificationModel
        Dim currentUser As ApiTypes.user = OtherApi.MyUser
        ' With no signed-in user, id 0 is used so previews still work; tags then read "user_id=0".
        If currentUser Is Nothing Then
            currentUser = New ApiTypes.user With {.id = 0}
        End If

        ' The Tag must convert to a number, or CInt throws; for example, a button tagged "40"
        ' produces a type 40 message preview.
        Select Case CInt(DirectCast(sender, Button).Tag)
            Case 3
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .type = 3, .text = My.Resources.notifycation_color_prewiew}
            Case 4
                ' Types 4 and 40 build the same message-style preview and differ only in type.
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .text = My.Resources.notifycation_color_prewiew, .type = 4, .Message = New ApiTypes.message With {.text = My.Resources.notifycation_color_prewiew}, .tag = "user_id=" & CStr(currentUser.id)}
            Case 40
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .text = My.Resources.notifycation_color_prewiew, .type = 40, .Message = New ApiTypes.message With {.text = My.Resources.notifycation_color_prewiew}, .tag = "user_id=" & CStr(currentUser.id)}
            Case 41
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .type = 41, .text = My.Resources.SendSuccessfully, .tag = "user_id=" & CStr(currentUser.id)}
            Case 8
                ' Types 8 and 9 show the device name at index 6 of the client's DeviceNames list
                ' in parentheses.
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .type = 8, .text = "(" & Api.Ex.ApiClients.ApiClient.CurrentClient.Messages.DeviceNames(6) & ")"}
            Case 9
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .type = 9, .text = "(" & Api.Ex.ApiClients.ApiClient.CurrentClient.Messages.DeviceNames(6) & ")"}
            Case 61
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .type = 61}
            Case 62
                notification = New MicroVKTypes.NotificationModel With {.user_id = currentUser.id, .type = 62}
            ' Unknown tags produce no notification, so the click does nothing.
            Case Else
                notification = Nothing
        End Select

        If notification IsNot Nothing Then
            ' ShowNotify takes a list, so the single preview is wrapped in a one-element array
            ' converted to a list.
            NotificationsManager.ShowNotify(New MicroVKTypes.NotificationModel() {notification}.ToList(), True, False)
        End If
    End Sub
End Class
