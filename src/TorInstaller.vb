Imports System.IO
Imports MicroVK.OtherLib.SettingSystem
Imports Microsoft.VisualBasic.FileIO
Public Class TorInstaller
#Region "Fields"

    Private Shared ReadOnly TargetPath As String = Path.Combine(RootPath, "Tor")

    Private Shared ReadOnly SourcePath As String = Path.Combine(ExePath, "Tor")

#End Region

#Region "Methods"

    ''' <summary>
    '''     Устанавливает инструменты
    ''' </summary>
    ''' <param name="zippedToolsDirectory">Путь к папке с архивом</param>
    Public Shared Sub Install(ByVal zippedToolsDirectory As String)
        Try
            ' The bundled "Tor" folder beside the program, whatever the working directory, is copied
            ' into zippedToolsDirectory.
            FileSystem.CopyDirectory(SourcePath, zippedToolsDirectory, UIOption.OnlyErrorDialogs)
            ' This is reached only if the copy did not throw. On failure the error is reported and
            ' the flag keeps its old value.
            My.Settings.TorInstalled = True

        Catch ex As Exception
            MetricaManager.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    '''     Проверяет закэшированы ли архивы с инструментами
    ''' </summary>
    ''' <param name="zippedToolsDirectory">Папка с инструментами</param>
    ''' <returns>True или false</returns>
    Public Shared Function CheckTorInstall(ByVal zippedToolsDirectory As String) As Boolean
        ' And, not AndAlso, so both version checks always run, even when the setting is False.
        Return My.Settings.TorInstalled And CheckTorVersion() And CheckPrivoxyVersion()
    End Function

    Private Shared Function CheckPrivoxyVersion() As Boolean
        If Not Directory.Exists(SourcePath) Then Return False
        ' Throws if the source folder holds no matching archive. A bundled archive whose name is
        ' absent from the target counts as not installed.
        Dim privoxyZipFile As String = Path.GetFileName(Directory.GetFiles(SourcePath, "privoxy*.zip").First) 'Получаем имя архива

        Return File.Exists(Path.Combine(TargetPath, privoxyZipFile))
    End Function

    Private Shared Function CheckTorVersion() As Boolean

        If Not Directory.Exists(SourcePath) Then Return False
        Dim torZipFile As String = Path.GetFileName(Directory.GetFiles(SourcePath, "tor-win32*.zip").First) 'Получаем имя архива

        Return File.Exists(Path.Combine(TargetPath, torZipFile))
    End Function
#End Region
End Class
