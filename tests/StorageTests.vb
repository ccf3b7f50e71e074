Imports System.IO
Imports System.Reflection

''' <summary>
''' Opens the program's database once, in a temporary folder: under Mono the local application
''' data folder follows XDG_DATA_HOME.
''' </summary>
Friend Module TestDb
    ''' <summary>
    ''' A new GUID in N format gives each test run its own folder.
    ''' </summary>
    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "MicroVK.Tests." & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Lazy makes the environment variable be set and Init run only once. Every caller gets the
    ''' same task. The variable has to be set first, because the database path comes from the local
    ''' application data folder.
    ''' </summary>
    Private ReadOnly _init As New Lazy(Of Task)(Function()
                                                    Environment.SetEnvironmentVariable("XDG_DATA_HOME", Folder)
                                                    Return MicroVKDB.Init()
                                                End Function)

    Friend Function Open() As Task
        Return _init.Value
    End Function
End Module

''' <summary>A setting as SettingsDBManager keeps them, whose Save needs no window.</summary>
Public Class SizeSetting
    Inherits SettingsDB

    Public Property Width As Double

    Public Sub New()
        ' The fixed Id is the row key: saving again updates the same row, which the test reads
        ' back by 77.
        Id = 77
    End Sub

    ''' <summary>
    ''' Calling Setup with this object directly stores the setting, without the window the base Save
    ''' needs.
    ''' </summary>
    Public Overrides Sub Save()
        Setup(Me)
    End Sub
End Class

<Collection("Db")>
Public Class StorageTests
    <Fact>
    Public Async Function InitCreatesTheDatabaseWithEveryTableTheProgramQueries() As Task
        Await TestDb.Open()

        Assert.True(File.Exists(Path.Combine(TestDb.Folder, "MicroVK", "Settings", "MicroVk.db")))
        For Each table In {"NoticeSettings", "NotificationDB", "SettingsDB"}
            ' GetTableInfoAsync returns a table's columns, and it is empty when the table does not
            ' exist.
            Assert.NotEmpty(Await MicroVKDB.Client.GetTableInfoAsync(table))
        Next
    End Function

    <Fact>
    Public Async Function NoticeSettingsKeepTheirTypesThroughTheDatabase() As Task
        Await TestDb.Open()
        ' 40 (chat message) and 41 (message sent) stay apart, as NotificationsManager looks them up.
        Await MicroVKDB.Client.InsertAsync(New NoticeSettings With {
            .Id = "c12", .Favorite = True, .ActiveNotifications = {4, 41}, .Ignore = True, .NotActiveNotifications = {40, 8}})

        ' The key is held in a local variable, which the query expression then compares against.
        Dim key = "c12"
        Dim row = Await MicroVKDB.Client.Table(Of NoticeSettings)().Where(Function(s) s.Id = key).FirstOrDefaultAsync()

        Assert.True(row.Favorite)
        Assert.Equal({4, 41}, row.ActiveNotifications)
        Assert.True(row.Ignore)
        Assert.Equal({40, 8}, row.NotActiveNotifications)
    End Function

    <Fact>
    Public Async Function SaveAllWritesEachSettingUnderItsTypeNameAndGetSettingRestoresIt() As Task
        Await TestDb.Open()
        Dim setting As New SizeSetting With {.Width = 640}
        ' This replaces the private static list of settings through reflection, so SaveAll writes
        ' only this one.
        GetType(SettingsDBManager).GetField("_allSettings", BindingFlags.NonPublic Or BindingFlags.Static).
            SetValue(Nothing, New List(Of SettingsDB) From {setting})

        Await SettingsDBManager.SaveAll()
        setting.Width = 1024
        ' The second save must update the row rather than add one, as the Single below requires.
        Await SettingsDBManager.SaveAll()

        Assert.Equal(1024, (Await SettingsDBManager.GetSetting(Of SizeSetting)()).Width)
        Dim row = (Await MicroVKDB.Client.Table(Of SettingsDB)().Where(Function(s) s.Id = 77).ToListAsync()).Single()
        Assert.Equal("SizeSetting", row.Name)
        ' The saved JSON does not carry the Value saved before it.
        Assert.DoesNotContain("Value", row.Value)
    End Function

    <Fact>
    Public Async Function GetSettingWithoutARowGivesTheDefaults() As Task
        Await TestDb.Open()

        ' No row is stored for this type, so GetSetting returns a new object with its defaults of
        ' 800 by 600.
        Dim state = Await SettingsDBManager.GetSetting(Of WindowsStateSettingDB)()

        Assert.Equal(800, state.ActualWidth)
        Assert.Equal(600, state.ActualHeight)
    End Function
End Class

