' Checks for an application update when the app runs from a ClickOnce network deployment, doing
' the blocking check on a thread-pool task. An available update is stored and reveals the window's
' update button. When showResult is set, the outcome or any error message appears as a toast, and
' an available update also opens the update flyout.
Imports System.Deployment.Application
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports Hardcodet.Wpf.TaskbarNotification
Imports MahApps.Metro
Imports MicroVK.WPFGrowlNotification
Public Class UpdateManager


    Public Shared Async Function CheckUpdate(Optional showResult As Boolean = False) As Task
        Try
            If DeploymentManager.IsNetworkDeployed Then
                ' The detailed check blocks, so it runs on the thread pool. When this is called
                ' from the UI thread, the await brings execution back there for the UI changes
                ' that follow.
                Dim ui As Deployment.Application.UpdateCheckInfo = Await Task.Factory.StartNew(Function() ApplicationDeployment.CurrentDeployment.CheckForDetailedUpdate())
                If ui.UpdateAvailable = True Then
                    ' The check result is kept in UpdateAvailable.DetailedUpdate for other code to
                    ' read.
                    UpdateAvailable.DetailedUpdate = ui
                    OtherApi.MyWindow1.UpdateButton.Visibility = Visibility.Visible

                End If
                ' Without showResult the check stays silent and only shows the button.
                If (showResult)
                    Dim updNotify As New WPFGrowlNotification.Notification()
                    Dim cupdNotify As New ControlNotificationMicroVk()
                    Dim updRez As New types.Notification()
                    updRez.title = "MicroVK"
                    ' The toast reports any available update, as the flyout below does.
                    updRez.text = If(ui.UpdateAvailable, My.Resources.UpdateAvailable, My.Resources.latest_version)
                    cupdNotify.DataContext = updRez
                    updNotify.Content = cupdNotify
                    OtherApi.GrowlNotifiactions1.AddNotification(updNotify)
                    If (ui.UpdateAvailable)
                        OtherApi.MyWindow1.FlyoutModernFrame1.Source = Nothing
                        OtherApi.MyWindow1.ShowFlyout(MahApps.Metro.Controls.Position.Left,
                                                      "Content/Flyouts/UpdateAvailable.xaml",
                                                      My.Resources.UpdateAvailable,
                                                      False, 0, False)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure in the check is reported to the user with its message.
            If (showResult)
                Dim updNotify As New WPFGrowlNotification.Notification()
                Dim cupdNotify As New ControlNotificationMicroVk()
                Dim updRez As New types.Notification()
                updRez.title = "MicroVK"
                updRez.text = ex.Message
                cupdNotify.DataContext = updRez
                updNotify.Content = cupdNotify
                OtherApi.GrowlNotifiactions1.AddNotification(updNotify)
            End If
        End Try
        ' Runs after both success and failure. A setup.exe in the working directory shows the
        ' button whatever the deployment state is.
        If System.IO.File.Exists("setup.exe") Then OtherApi.MyWindow1.UpdateButton.Visibility = Visibility.Visible
    End Function
End Class
