Imports System.Globalization
Imports System.Threading
Imports System.Windows.Threading
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' Starts the program: one instance at a time, the shared services first, then the main window;
''' on exit the settings are saved and the services stopped.
''' </summary>
Class Application
    Private _instanceMonitor As Mutex

    Private Async Sub Application_Startup(sender As Object, e As StartupEventArgs)
        If MicroVKConst.UseApplicationInstanceMonitor Then
            Dim isFirst As Boolean
            _instanceMonitor = New Mutex(True, "MicroVK.InstanceMonitor", isFirst)
            If Not isFirst Then
                _instanceMonitor = Nothing
                Shutdown()
                Return
            End If
        End If

        MetricaManager.Init()
        MetricaManager.Activate("YOUR_METRICA_API_KEY")
        MyJsonConvert.Init()
        ApiClient.Lang = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName
        Await MicroVKDB.Init()
        TrayIconManager.Init()
        ThemeManager.Init()
        ClipGeometriesHelper.Update()

        MainWindow = New MainWindow
        ' The window opens at the size and state it had when the program last closed.
        Await SettingsDBManager.InitAll()
        ' Shows the main window, or only the compact dialog a microvk://im?…&compact=1 link asks for.
        ProtocolHandler.ProcessingCommandLineArg(ProtocolHandler.GetQueryString())
        HotKeyManager.InitializeHotkeys()
        Updater.UpdateManager.CheckUpdate()
    End Sub

    ''' <summary>Lets a new process of this program start while this one is still closing.</summary>
    Public Sub RemoveInstanceMonitor()
        If _instanceMonitor Is Nothing Then Return
        _instanceMonitor.ReleaseMutex()
        _instanceMonitor.Dispose()
        _instanceMonitor = Nothing
    End Sub

    Private Sub Application_Exit(sender As Object, e As ExitEventArgs)
        My.Settings.Save()
        SettingsDBManager.SaveAll().Wait()
        ApiClient.CurrentClient.LongPollServerParser.Stop()
        NetworkManager.StopTor()
        TrayIconManager.Close()
        RemoveInstanceMonitor()
    End Sub

    Private Sub Application_DispatcherUnhandledException(sender As Object, e As DispatcherUnhandledExceptionEventArgs)
        MetricaManager.ReportUnhandledException(e.Exception)
    End Sub
End Class
