' Holds one update-check result in a form shared by both install types: one constructor reads
' ClickOnce's check result, the other a GitHub release, and the display strings are derived from
' those values.
Imports System.Deployment.Application
Imports Octokit


Namespace Updater
Public Class UpdateInformation

    ''' <param name="updateCheckInfo">
    ''' Used by ClickOnce
    ''' </param>
    Sub New(updateCheckInfo As UpdateCheckInfo)

        ' A failed ClickOnce check passes Nothing, which leaves every property at its default, so
        ' UpdateAvailable stays False.
        If updateCheckInfo Is Nothing Then
            Return
        End If

        UpdateAvailable = updateCheckInfo.UpdateAvailable

        ' Size and remote version are filled only when an update exists; otherwise they stay 0 and
        ' Nothing.
        If Not UpdateAvailable Then
            Return
        End If

        UpdateSizeBytes = updateCheckInfo.UpdateSizeBytes
        RemoteAppVersion = updateCheckInfo.AvailableVersion
    End Sub

    ''' <param name="release">
    ''' Used by InnoSetup
    ''' </param>
    Sub New(release As Release)
        exeFile = release.Assets.FirstOrDefault(Function(asset) asset.Name.EndsWith(".exe", StringComparison.Ordinal))

        UpdateSizeBytes = exeFile.Size
        RemoteAppVersion = New Version(release.TagName)

        ' The tag text must parse as a Version; for example, tag "2.1.0" against a local version
        ' of 2.0.5 gives True.
        UpdateAvailable = RemoteAppVersion > DeploymentManager.RawVersion
        UpdateInfoText = release.Body
    End Sub

    Public exeFile As ReleaseAsset


    Public Property UpdateSizeBytes As Double
    Public Property RemoteAppVersion As Version
    Public Property UpdateAvailable As Boolean
    ''' <summary>The release notes (InnoSetup); Nothing for ClickOnce.</summary>
    Public Property UpdateInfoText As String
    ''' <summary>The files of the update; neither updater reports them, so the list stays empty.</summary>
    Public Property UpdateFiles As New List(Of ViewModels.UpdateFileViewModel)

    Public ReadOnly Property SizeString As String
        Get
            ' Converts bytes to megabytes rounded to two places: 1,500,000 / 1024 / 1024 ≈ 1.4305,
            ' shown as 1.43.
            Dim mbyteSize As Double = UpdateSizeBytes / 1024 / 1024

            Return Math.Round(mbyteSize, 2).ToString()
        End Get
    End Property

    Public ReadOnly Property LocalAppVersion() As String
        Get
            Return DeploymentManager.RawVersion.ToString()
        End Get

    End Property


End Class
End Namespace
