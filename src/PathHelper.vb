' Joins a name onto OtherLib.SettingSystem.RootPath or DeploymentManager.ExeFolder; with
' Path.Combine an absolute name replaces the folder entirely.
Imports System.IO

Public Class PathHelper
    Public Shared Function ToRelativeLocalApplicationData(name As String) As String
        Return Path.Combine(OtherLib.SettingSystem.RootPath, name)
    End Function

    Public Shared Function ToRelativeExe(name As String) As String
        Return Path.Combine(DeploymentManager.ExeFolder, name)
    End Function
End Class
