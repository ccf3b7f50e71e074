' Picks one updater from the deployment type and runs its check, then updates the main window. The
' update button appears when an update exists or a setup.exe is present. When the caller asked for
' a result, the method also opens the update flyout and posts a notification. UpdateInfo reads
' straight through to the chosen updater's result, so it reflects only the latest completed check.
Imports System.IO
Imports System.Windows
Imports MahApps.Metro.Controls

Namespace Updater
Public Class UpdateManager
    ''' <summary>
    ''' The updater of the way the program was installed (MicroVKConst.DeploymentType).
    ''' </summary>
    Public Shared currentUpdater As Updater = If(MicroVKConst.DeploymentType = DeploymentManager.DeploymentTypes.InnoSetup, New InnoSetup(), CType(New ClickOnce(), Updater))

    Public Shared ReadOnly AppTitle As String = "MicroVK"
    Public Shared ReadOnly AppVersion As String = DeploymentManager.Version3
    Public Shared ReadOnly TextUpdateAvailable As String = "доступно обновление"
    Public Shared ReadOnly TextNewVersion As String = "Новая версия"
    Public Shared ReadOnly TextInstalled As String = "установлена"

    Public Shared ReadOnly Property UpdateInfo As UpdateInformation
        Get
            Return currentUpdater?.UpdateInfo
        End Get

    End Property

    ''' <summary>
    ''' Because this is Async Sub, callers cannot await it: control returns to them at the first
    ''' Await, and the window changes happen after the check finishes.
    ''' </summary>
    Public Shared Async Sub CheckUpdate(Optional ByVal showResult As Boolean = False)
        Try
            Await currentUpdater.Check(showResult)
        Catch ex As Exception

            MetricaManager.ReportError(ex.Message, ex)

            ' A failed check is shown as its error, not as the latest version.
            If showResult Then NotificationsManager.AddNotification(New ControlNotificationMicroVk(), "MicroVK", ex.Message)
            showResult = False
        End Try

        ' The relative path is resolved against the current working directory, and this runs even
        ' when the check threw.
        If File.Exists("setup.exe") Then
            OtherApi.MyWindow1.UpdateButton.Visibility = Visibility.Visible
        End If

        ' With no check result, the null-propagated value is Nothing, which If treats as False.
        If UpdateInfo?.UpdateAvailable Then
            OtherApi.MyWindow1.UpdateButton.Visibility = Visibility.Visible


            If showResult Then
                OtherApi.MyWindow1.FlyoutModernFrame1.Source = Nothing
                OtherApi.MyWindow1.ShowFlyout(Position.Left, "Content/Flyouts/UpdateAvailable.xaml", My.Resources.UpdateAvailable, False, 0, False)
            End If
        End If

        If showResult Then
            NotificationsManager.AddNotification(New ControlNotificationMicroVk(), "MicroVK", If(UpdateInfo?.UpdateAvailable, My.Resources.UpdateAvailable, My.Resources.latest_version))
        End If
    End Sub

End Class
End Namespace
