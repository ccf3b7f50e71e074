' Holds the app's one SQLite connection in the shared Client property and defines the notification
' row saved there. Init builds a path under local application data, opens the connection and
' creates the NoticeSettings, NotificationDB and SettingsDB tables, so it must finish before other
' code uses Client.
Imports System.IO
Imports Newtonsoft.Json
Imports SQLite

Public Class MicroVKDB
    Inherits SQLiteAsyncConnection
    Public Sub New(databasePath As String, Optional storeDateTimeAsTicks As Boolean = False)
        ' ReadWrite with Create opens the file or makes it if absent, and FullMutex serializes
        ' SQLite access so the shared connection can be used from several threads.
        MyBase.New(databasePath,
                   SQLiteOpenFlags.ReadWrite Or SQLiteOpenFlags.Create Or SQLiteOpenFlags.FullMutex,
                   storeDateTimeAsTicks)

    End Sub

    ''' <summary>
    ''' Opens or creates LocalApplicationData\MicroVK\Settings\MicroVk.db and makes sure every table
    ''' exists before anything reads it.
    ''' </summary>
    Public Shared Async Function Init() As Task
        Dim localAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim settingsFolder = Path.Combine(Path.Combine(localAppData, "MicroVK"), "Settings")
        If Not Directory.Exists(settingsFolder) Then Directory.CreateDirectory(settingsFolder)
        Dim databasePath = Path.Combine(settingsFolder, "MicroVk.db")
        Try
            ' A failure to open is reported through MetricaManager rather than rethrown.
            Client = New MicroVKDB(databasePath)
        Catch ex As Exception
            MetricaManager.ReportError(ex.Message, ex)
        End Try
        Await Client.CreateTableAsync(Of NoticeSettings)
        Await Client.CreateTableAsync(Of MicroVKDBTypes.NotificationDB)
        Await Client.CreateTableAsync(Of SettingsDB)
    End Function
    Public Shared Property Client As MicroVKDB

End Class
Namespace MicroVKDBTypes
Class NotificationDB
    ''' <summary>
    ''' sqlite-net needs a parameterless constructor to build objects from rows it reads back.
    ''' </summary>
    Public Sub New()
    End Sub

    Sub New(notificationModel As MicroVKTypes.NotificationModel)
        Type = notificationModel.type
        UserId = notificationModel.user_id
        ChatId = notificationModel.chat_id
        Title = notificationModel.title
        Text = notificationModel.text
        Tag = notificationModel.tag
        [Date] = notificationModel.date
        ' The sender name is resolved once, when the object is built, and stored as text with the
        ' row.
        from_name = New Converter.ConverterNameGet().Convert(notificationModel.user_id, Nothing, Nothing, Nothing).ToString()
    End Sub
    <SQLite.PrimaryKeyAttribute, SQLite.AutoIncrementAttribute>
    Property Id As Integer
    Public Property Type As Integer
    Public Property UserId As Integer
    Public Property ChatId As Integer
    Public Property Title As String

    Public Property Text As String
    Public Property Tag As String

    Public Property [Date] As String
    Public Property from_name As String

    ''' <summary>
    ''' The query is deferred, so each enumeration builds fresh NotificationDB objects and calls the
    ''' name converter again.
    ''' </summary>
    Friend Shared Function ConvertAll(notifications As IEnumerable(Of MicroVKTypes.NotificationModel)) As IEnumerable
        Return From notification In notifications Select New NotificationDB(notification)
    End Function

End Class

End Namespace
