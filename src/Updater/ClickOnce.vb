Imports System.Deployment.Application
Imports System.Threading.Tasks

Namespace Updater
Public Class ClickOnce
    Inherits Updater

#Disable Warning CC0052 ' Can be bound at compile time
#Disable Warning CC0022 ' Should be disposed

    Async Overrides Function Check(showUI As Boolean) As Task

        ' Outside a ClickOnce deployment nothing is checked and UpdateInfo keeps its previous
        ' value.
        If DeploymentManager.IsNetworkDeployed Then
            Dim updateCheckInfo As UpdateCheckInfo = Nothing

            Try
                ' CheckForDetailedUpdate blocks, so it runs off the calling thread.
                updateCheckInfo = Await Task.Factory.StartNew(Of UpdateCheckInfo)(Function() ApplicationDeployment.CurrentDeployment.CheckForDetailedUpdate())
            Catch ex As Exception
                ' This exception can occur when a new manifest
                ' has been detected, but cannot be downloaded.    
                NotificationsManager.AddNotification(New ControlNotificationMicroVk(), "MicroVK", ex.Message)
            End Try

            ' After a failed check updateCheckInfo is Nothing, which yields UpdateAvailable False.
            UpdateInfo = New UpdateInformation(updateCheckInfo)
        End If


    End Function
#Enable Warning CC0052 ' Can be bound at compile time
#Enable Warning CC0022 ' Should be disposed

End Class
End Namespace
