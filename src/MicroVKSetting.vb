' Reads and writes settings objects as JSON files in a MicroVK\Settings folder under
' LocalApplicationData, one file per name. Each method rebuilds that folder path, creates the
' folder if it is absent, and stores it in the shared _appConfigPath before building the file
' name. The field therefore holds the folder from the most recent call. The synchronous load falls
' back to a new T when no file exists, while the async load and the save delegate the file work to
' FileUtils.
Imports System.IO
Imports Newtonsoft.Json

Public Class MicroVKSetting
    Private Shared _appConfigPath As String

    Public Shared Function LoadSettings(Of T As New)(name As String, isConfig As Boolean) As T
        Dim localApplicationDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim appDataFolder As String = Path.Combine(localApplicationDataFolder, "MicroVK")
        Dim appFolder As String = Path.Combine(appDataFolder, "Settings")

        If Not Directory.Exists(appFolder) Then Directory.CreateDirectory(appFolder)
        _appConfigPath = appFolder
        ' The name gets ".config" inserted only when isConfig is true, so name "notice" maps to
        ' "notice.config.json" or "notice.json", and the two never share a file.
        Dim file As String = Path.Combine(_appConfigPath, $"{name}{If(isConfig, ".config", "")}.json")
        If IO.File.Exists(file) Then
            Dim text As String = IO.File.ReadAllText(file)
            Return JsonConvert.DeserializeObject(Of T)(text)
        Else
            ' A missing file yields a default-constructed T, which is why T carries the New
            ' constraint.
            Return New T()
        End If
    End Function

    Public Shared Async Function LoadSettingsAsync(Of T As New)(name As String, isConfig As Boolean) As Task(Of T)
        Dim localApplicationDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim appDataFolder As String = Path.Combine(localApplicationDataFolder, "MicroVK")
        Dim appFolder As String = Path.Combine(appDataFolder, "Settings")

        If Not Directory.Exists(appFolder) Then Directory.CreateDirectory(appFolder)
        _appConfigPath = appFolder
        Dim file As String = Path.Combine(_appConfigPath, $"{name}{If(isConfig, ".config", "")}.json")
        Return Await FileUtils.ReadJsonAsync(Of T)(file)
    End Function

    Public Shared Sub SaveSettings(name As String, value As Object, Optional isConfig As Boolean = False)
        Dim localApplicationDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim appDataFolder As String = Path.Combine(localApplicationDataFolder, "MicroVK")
        Dim appFolder As String = Path.Combine(appDataFolder, "Settings")
        Try

            If Not Directory.Exists(appFolder) Then Directory.CreateDirectory(appFolder)
            _appConfigPath = appFolder
            ' WriteJsonAsync is called without Await, so this method returns without waiting on
            ' the write.
            Call FileUtils.WriteJsonAsync(Path.Combine(_appConfigPath, $"{name}{If(isConfig, ".config", "")}.json"), value)
        Catch ex As Exception
            ' Failures are reported to MetricaManager and swallowed, so callers get no sign that a
            ' save failed.
            Call MetricaManager.ReportError(ex.Message, ex)
        End Try
    End Sub

End Class
