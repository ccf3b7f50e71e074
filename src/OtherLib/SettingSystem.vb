Imports System.IO

Namespace OtherLib
    ''' <summary>Where the program keeps its files.</summary>
    Public Class SettingSystem
        ''' <summary>%LocalAppData%\MicroVK, the folder of the user's data.</summary>
        Public Shared ReadOnly Property RootPath As String =
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MicroVK")

        ''' <summary>The folder of the program's own files.</summary>
        Public Shared ReadOnly Property ExePath As String
            Get
                Return DeploymentManager.ExeFolder
            End Get
        End Property
    End Class
End Namespace
