' SettingEntry works out the settings folder, MicroVK\Settings under local application data, on
' the first Save and creates it if it is missing. Subclasses can override Save to write their own
' data there.
Imports System.IO
Imports System.Xml.Serialization

Public Class SettingEntry
    Private _settingsPath As String

    Public Overridable Sub Save()
        InitPath()

        If Not Directory.Exists(_settingsPath) Then Directory.CreateDirectory(_settingsPath)
    End Sub

    Private Sub InitPath()
        ' The path is resolved once and reused by later saves.
        If MyExtension.IsNullOrEmpty(_settingsPath) Then
            Dim localAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            _settingsPath = Path.Combine(Path.Combine(localAppData, "MicroVK"), "Settings")
        End If
    End Sub
End Class

Public Class SettingsManager

End Class
