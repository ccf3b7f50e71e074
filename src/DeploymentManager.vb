' Finds where the running executable lives and which version it is, and restarts it. ExeFolder and
' ExePath work their paths out from the executing assembly on first read and keep them in shared
' fields. RestartApp starts a fresh process through ExePath or RunLauncher, then shuts the current
' one down. The version properties read the assembly on every call.
Imports System.IO

Public Class DeploymentManager

#Region "Fields"


    Private Shared _exeFolder As String

    Private Shared _exePath As String

#End Region

#Region "Properties"


    Public Shared ReadOnly Property ExeFolder As String
        Get
            ' Computed once and cached: the folder that holds the executing assembly.
            If _exeFolder.IsNullOrEmpty() Then _exeFolder = Directory.GetParent(Reflection.Assembly.GetExecutingAssembly.Location).FullName
            Return _exeFolder
        End Get
    End Property

    Public Shared ReadOnly Property Version3 As String
        Get
            Dim ver = Reflection.Assembly.GetExecutingAssembly.GetName.Version
            Return String.Format("{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build)
        End Get
    End Property

    Public Shared ReadOnly Property RawVersion As Version
        Get
            Return Reflection.Assembly.GetExecutingAssembly.GetName.Version
        End Get
    End Property

    Public Shared ReadOnly Property ExePath As String
        Get
            If _exePath.IsNullOrEmpty() Then _exePath = Path.Combine(Directory.GetParent(Reflection.Assembly.GetExecutingAssembly.Location).FullName, Reflection.Assembly.GetExecutingAssembly.ManifestModule.Name)
            Return _exePath
        End Get
    End Property

    Public Shared ReadOnly Property IsNetworkDeployed As Boolean
        Get
            ' Any exception from the deployment query counts as not network-deployed.
            Try
                Return System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public Shared Property Config As Api.MicroVKConfig


#End Region

#Region "Methods"


    Public Shared Sub FirstRun()
        NetHelper.RunTask(Sub()

                          End Sub)

    End Sub

    Public Shared Function RunLauncher() As Boolean
        ' Looks one folder above the executable's folder. If that file is absent, nothing is
        ' started and the result is False.
        Dim launcherExe = Path.Combine(Directory.GetParent(ExeFolder).FullName, "MicroVK.exe")
        If File.Exists(launcherExe) Then
            Process.Start(launcherExe)
            Return True
        End If
        Return False

    End Function

    Public Shared Sub RestartApp(Optional isRunLauncher As Boolean = False)
        ' The instance monitor is dropped and settings are saved before the new process starts,
        ' and shutdown comes last. With isRunLauncher set, the launcher is tried first and the
        ' app's own executable is the fallback.
        TryCast(Application.Current, Application)?.RemoveInstanceMonitor()
        My.Settings.Save()
        If Not isRunLauncher Then
            Process.Start(ExePath)
        Else
            If Not RunLauncher() Then
                Process.Start(ExePath)
            End If
        End If

        OtherApi.Shutdown()
    End Sub



#End Region

    Public Enum DeploymentTypes As Integer
        ClickOnce = 0
        InnoSetup = 1
    End Enum

End Class
