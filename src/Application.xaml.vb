Imports System.Globalization
Imports System.IO
Imports System.IO.Pipes
Imports System.Threading
Imports System.Windows.Threading
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' Starts the program: one instance at a time, the shared services first, then the main window;
''' on exit the settings are saved and the services stopped. A later start hands its link to the
''' running instance over a pipe and exits.
''' </summary>
Class Application
    Private _instanceMonitor As Mutex
    ' The instance mutex is per session, and so is the pipe.
    Private Shared ReadOnly LinkPipeName As String = "MicroVK.Links." & Process.GetCurrentProcess().SessionId

    Private Async Sub Application_Startup(sender As Object, e As StartupEventArgs)
        If MicroVKConst.UseApplicationInstanceMonitor Then
            Dim isFirst As Boolean
            _instanceMonitor = New Mutex(True, "MicroVK.InstanceMonitor", isFirst)
            If Not isFirst Then
                _instanceMonitor = Nothing
                Try
                    Using pipe As New NamedPipeClientStream(".", LinkPipeName, PipeDirection.Out)
                        pipe.Connect(10000)
                        Using writer As New StreamWriter(pipe)
                            writer.Write(ProtocolHandler.GetQueryString())
                        End Using
                    End Using
                Catch ex As TimeoutException
                    ' The running instance did not listen within ten seconds (still starting, or closing):
                    ' the link is dropped.
                End Try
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
        If _instanceMonitor IsNot Nothing Then ListenForLinks()
        HotKeyManager.InitializeHotkeys()
        Updater.UpdateManager.CheckUpdate()
    End Sub

    ''' <summary>
    ''' Opens each link a later start hands over, as the start's own link is opened. The awaits
    ''' resume on the UI thread, where this is called.
    ''' </summary>
    Private Async Sub ListenForLinks()
        Do
            ' A restarted instance may listen while this one is still closing, so more than one may.
            Using pipe As New NamedPipeServerStream(LinkPipeName, PipeDirection.In, NamedPipeServerStream.MaxAllowedServerInstances,
                                                   PipeTransmissionMode.Byte, PipeOptions.Asynchronous)
                Await pipe.WaitForConnectionAsync()
                Using reader As New StreamReader(pipe)
                    ProtocolHandler.ProcessingCommandLineArg(Await reader.ReadToEndAsync())
                End Using
            End Using
        Loop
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
