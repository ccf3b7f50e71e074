' Shows an available update and installs it by one of two routes. If the update info names an
' installer executable, WebClient downloads it to the temp folder, with progress shown in the bar
' and text, and on success starts it with InnoSetup's silent, force-close switches. Otherwise a
' ClickOnce update of the current deployment runs and the application restarts once it completes.
' The install button is disabled when there is nothing to install and while a download runs. A
' second button starts setup.exe and shuts the application down.
Imports System.ComponentModel
Imports System.Deployment.Application
Imports System.Diagnostics
Imports System.Net
Imports System.Windows
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Updater

Public NotInheritable Class UpdateAvailable
    Implements IContent

    ''' <summary>
    ''' Set just before the download starts, and read when the download completes to launch the
    ''' installer.
    ''' </summary>
    Private exePath As String

    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation

    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom

    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
        InstallButton.IsEnabled = False
        ' Install is offered only when update info exists or the application is
        ' ClickOnce-deployed; with neither, the panel keeps its button disabled.
        If Updater.UpdateManager.UpdateInfo Is Nothing AndAlso Not DeploymentManager.IsNetworkDeployed Then
            Return
        End If

        InstallButton.IsEnabled = True
        DataContext = Updater.UpdateManager.UpdateInfo
        GitHubBBCodeBlock.Visibility = False.ToVisibility
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom

    End Sub

    Private Sub InstallButton_OnClick(sender As Object, e As RoutedEventArgs)
        ' Disabling the button first stops a second click from starting a parallel download or
        ' update.
        InstallButton.IsEnabled = False

        ' An InnoSetup release: its installer is downloaded and run.
        Dim exeFile = Updater.UpdateManager.UpdateInfo?.exeFile
        If exeFile IsNot Nothing Then
            ' The installer keeps the release asset's file name, placed in the user's temp folder.
            exePath = IO.Path.Combine(IO.Path.GetTempPath(), exeFile.Name)
            Dim w As New WebClient
            AddHandler w.DownloadProgressChanged, AddressOf w_DownloadProgressChanged
            AddHandler w.DownloadFileCompleted, AddressOf w_DownloadFileCompleted
            w.DownloadFileAsync(New Uri(exeFile.BrowserDownloadUrl), exePath)
            ' Returning here keeps the ClickOnce route from also running for an installer release.
            Return
        End If

        ' Removing before adding keeps a single subscription when Install is clicked again.
        RemoveHandler ApplicationDeployment.CurrentDeployment.UpdateCompleted, AddressOf CurrentDeployment_UpdateCompleted
        AddHandler ApplicationDeployment.CurrentDeployment.UpdateCompleted, AddressOf CurrentDeployment_UpdateCompleted

        RemoveHandler ApplicationDeployment.CurrentDeployment.UpdateProgressChanged,
            AddressOf CurrentDeployment_UpdateProgressChanged
        AddHandler ApplicationDeployment.CurrentDeployment.UpdateProgressChanged, AddressOf CurrentDeployment_UpdateProgressChanged

        ' The handlers above report progress and completion of this asynchronous update.
        ApplicationDeployment.CurrentDeployment.UpdateAsync()
    End Sub

    Private Sub w_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs)
        ' The button is re-enabled on both success and failure. The status shows the error
        ' message, or is cleared when there is none.
        InstallButton.IsEnabled = True
        StatusTextBlock.Text = e.Error?.Message
        If e.Error Is Nothing Then
            Process.Start(exePath, "/SILENT /FORCECLOSEAPPLICATIONS")
        End If
    End Sub

    Private Sub w_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
        ' For example, 42 is shown as "42%".
        ProgressPercentageTextBlock.Text = e.ProgressPercentage & "%"
        UpdateProgressBar.Value = e.ProgressPercentage
    End Sub

    Private Sub CurrentDeployment_UpdateProgressChanged(sender As Object, e As DeploymentProgressChangedEventArgs)
        ' Any other state leaves the status text as it was, and only the percentage is updated.
        Select Case e.State
            Case DeploymentProgressState.DownloadingApplicationFiles
                StatusTextBlock.Text = My.Resources.DownloadingApplicationFiles

            Case DeploymentProgressState.DownloadingApplicationInformation
                StatusTextBlock.Text = My.Resources.DownloadingApplicationInformation

            Case DeploymentProgressState.DownloadingDeploymentInformation
                StatusTextBlock.Text = My.Resources.DownloadingDeploymentInformation
        End Select

        ProgressPercentageTextBlock.Text = e.ProgressPercentage & "%"
        UpdateProgressBar.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Because this is Shared, the delegate is the same from any panel instance, so the
    ''' RemoveHandler above always matches it. Only a completed update leads to a restart; an
    ''' error is shown.
    ''' </summary>
    Private Shared Sub CurrentDeployment_UpdateCompleted(sender As Object, e As AsyncCompletedEventArgs)
        If e.Error IsNot Nothing Then
            NotificationsManager.AddNotification(New ControlNotificationMicroVk(), "MicroVK", e.Error.Message)
        ElseIf Not e.Cancelled Then
            OtherApi.Restart()
        End If
    End Sub

    Private Sub InstallNetButton_OnClick(sender As Object, e As RoutedEventArgs)
        ' setup.exe is started by a relative name, and the application shuts down without waiting
        ' for it.
        Process.Start("setup.exe")
        OtherApi.Shutdown()
    End Sub
End Class
