' Window settings are saved as JSON rows in a SQLite table, one row per setting class, matched by
' type name. InitAll loads each registered setting, or a default instance, and Apply pushes it
' onto the main window. SaveAll calls every Save first, which copies the window's current state
' into the object and serializes it into Value, then writes the rows. Before InitAll runs, the
' list is empty and SaveAll writes nothing.
Imports System.Windows
Imports Newtonsoft.Json
Imports SQLite

Public Class SettingsDB

    <PrimaryKey>
    Public Property Id As Integer
    Public Property Name As String = ""
    ' Left out of the JSON, so a saved Value does not hold the one saved before it.
    <JsonIgnore>
    Public Property Value As String = ""

    Public Overridable Sub Apply()
    End Sub


    Public Overridable Sub Save()
    End Sub

    Public Sub Setup(setting As SettingsDB)
        Value = JsonConvert.SerializeObject(setting)
    End Sub
End Class

Public Class SettingsDBManager

    Private Shared _allSettings As New List(Of SettingsDB)

    Public Shared Async Function InitAll() As Task
        _allSettings = New List(Of SettingsDB) From {
            Await GetSetting(Of WindowsStateSettingDB)()
        }

        For Each setting In _allSettings
            setting.Apply()
        Next
    End Function

    Public Shared Async Function GetSetting(Of T As New)() As Task(Of T)
        Dim name = GetType(T).Name
        ' Only the first row with this type name is used.
        Dim row = Await MicroVKDB.Client.Table(Of SettingsDB).Where(Function(s) s.Name = name).FirstOrDefaultAsync()
        Dim setting As T

        ' When no row exists, the whole condition is Nothing, which If treats as False, so a
        ' default instance is built.
        If Not row?.Value.IsNullOrEmpty Then
            setting = Await MyJsonConvert.DeserializeObjectAsync(Of T)(row?.Value)
        Else
            setting = New T()
        End If


        ' Covers a deserialize result of Nothing.
        If setting Is Nothing Then setting = New T()
        Return setting
    End Function

    ''' <summary>
    ''' Each setting reads its values on the calling (UI) thread first; the rows are then written
    ''' off it, so the caller may wait for the task while the program closes.
    ''' </summary>
    Public Shared Async Function SaveAll() As Task
        For Each setting In _allSettings
            setting.Save()
        Next
        For Each setting In _allSettings
            Await MicroVKDB.Client.InsertOrReplaceAsync(
                New SettingsDB() With {
                    .Id = setting.Id,
                    .Name = setting.GetType().Name,
                    .Value = setting.Value
                    }
                ).ConfigureAwait(False)
        Next
    End Function

End Class

Public Class WindowsStateSettingDB
    Inherits SettingsDB

    Public Property ActualHeight As Double = 600
    Public Property ActualWidth As Double = 800
    Public Property WindowState As WindowState = WindowState.Normal

    ''' <summary>
    ''' A fixed Id means each save replaces the same row.
    ''' </summary>
    Public Sub New()
        Id = 1
    End Sub


    Public Overrides Sub Apply()
        OtherApi.MyWindow1.WindowState = WindowState
        OtherApi.MyWindow1.Width = ActualWidth
        OtherApi.MyWindow1.Height = ActualHeight
    End Sub

    Public Overrides Sub Save()
        ' A minimized state is never stored, so a window closed while minimized reopens in its
        ' last other state.
        If OtherApi.MyWindow1.WindowState <> WindowState.Minimized Then
            WindowState = OtherApi.MyWindow1.WindowState
        End If

        ' Size is taken only from a normal window, so a maximized close keeps the earlier restored
        ' size, such as 800 by 600.
        If WindowState = WindowState.Normal Then
            ActualWidth = OtherApi.MyWindow1.ActualWidth
            ActualHeight = OtherApi.MyWindow1.ActualHeight
        End If

        Setup(Me)
    End Sub

End Class
