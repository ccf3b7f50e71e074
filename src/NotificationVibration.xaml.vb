' Checks whether gamepad vibration can be used and shows the reason in ErrorTextBlock when it
' cannot, on load and on the refresh link.
Imports System.Windows
Imports System.Windows.Controls
Imports MicroVK.X

Public NotInheritable Class NotificationVibration
    Private Sub RefreshHyperlink_OnClick(sender As Object, e As RoutedEventArgs)
        Refresh()
    End Sub
    Private Sub Refresh()
        Dim currentGamepad As Gamepad = GamepadManager.GetGamepad()
        ' Clearing first removes an earlier message once the problem is gone.
        ErrorTextBlock.Text = ""
        ' A missing XInput DLL is reported before looking for a device, since no gamepad can be
        ' read without it.
        If (GamepadManager.HasXinputDll()) Then
            If (currentGamepad Is Nothing) Then
                ErrorTextBlock.Text = "Устройство не обнаружено"
            Else
            End If
        Else
            ErrorTextBlock.Text = My.Resources.Xinput1_4DllError
        End If
    End Sub
    Private Sub NotificationVibration_OnLoaded(sender As Object, e As RoutedEventArgs)
        Refresh()
    End Sub

    Private Sub ButtonBase_OnClick(sender As Object, e As RoutedEventArgs)
        Dim currentGamepad As Gamepad = GamepadManager.GetGamepad()
    End Sub

End Class
