Imports System.Windows
Imports SQLite

Public Class SettingsDB

    <PrimaryKey>
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property Value As String = ""

    Public Overridable Sub Apply()
    End Sub


    Public Overridable Sub Save()
    End Sub

    Public Async Sub Setup(o As SettingsDB)
        Value = Await MyJsonConvert.SerializeObjectAsync(o)
    End Sub
End Class

Public Class SettingsDBManager

    Private Shared _allSettings As New List(Of SettingsDB)

    Public Shared Async Sub InitAll()
        _allSettings = New List(Of SettingsDB) From {
            Await GetSetting(Of WindowsStateSettingDB)()
        }

        For Each setting In _allSettings
            setting.Apply()
        Next
    End Sub

    Public Shared Async Function GetSetting(Of T As New)() As Task(Of T)
        Dim db = Await MicroVKDB.Client.Table(Of SettingsDB).Where(Function(s) s.Name = "T").FirstOrDefaultAsync()
        Dim obj As T

        ' A missing row or an empty Value falls through to the defaults.
        If Not db?.Value.IsNullOrEmpty Then
            obj = Await MyJsonConvert.DeserializeObjectAsync(Of T)(db?.Value)
        Else
            obj = New T()
        End If


        ' Deserialization can still yield Nothing; fall back to defaults then too.
        If obj Is Nothing Then obj = New T()
        Return obj
    End Function

    Public Shared Async Sub SaveAll()
        For Each setting In _allSettings
            ' InsertOrReplace keys on the Id primary key, so each settings type keeps one row that
            ' is overwritten on every save.
            Await MicroVKDB.Client.InsertOrReplaceAsync(
                New SettingsDB() With {
                    .Id = setting.Id,
                    .Name = setting.Name,
                    .Value = setting.Value
                    }
                )
        Next
    End Sub

End Class

Public Class WindowsStateSettingDB
    Inherits SettingsDB

    Public Property ActualHeight As Double = 600
    Public Property ActualWidth As Double = 800
    Public Property WindowState As WindowState = WindowState.Normal

    Public Sub New()
        ' Fixed Id, so this setting always maps to the same database row.
        Id = 1
    End Sub


    Public Overrides Sub Apply()
        OtherApi.MyWindow1.WindowState = WindowState
        OtherApi.MyWindow1.Width = ActualWidth
        OtherApi.MyWindow1.Height = ActualHeight
    End Sub

    Public Overrides Sub Save()
        If WindowState <> WindowState.Minimized Then
            WindowState = OtherApi.MyWindow1.WindowState
        End If

        ' Size is captured only in the Normal state, so a maximized or minimized window never
        ' overwrites the restored size kept for the next start.
        If WindowState = WindowState.Normal Then
            ActualWidth = OtherApi.MyWindow1.ActualWidth
            ActualHeight = OtherApi.MyWindow1.ActualHeight
        End If

        Setup(Me)
    End Sub

End Class
