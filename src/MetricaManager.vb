' Forwards analytics events and errors to Yandex Metrica. Init sets up the local storage folder
' and the library settings, and Activate then starts the library with an API key. Both stamp the
' assembly's four-part version as the reported app version.
Imports System.IO
Imports Yandex.Metrica

Public Class MetricaManager

#Region "Fields"


    Private Shared _init As Boolean

#End Region

#Region "Methods"

    Public Shared Sub ReportEvent(eventName As String)
        YandexMetrica.ReportEvent(eventName)
    End Sub

    Public Shared Sub ReportEvent(eventName As String, json As String)
        YandexMetrica.ReportEvent(eventName, json)
    End Sub

    Public Shared Sub ReportError(message As String, exception As Exception)
        YandexMetrica.ReportError(message, exception)
        ShowError(exception)
    End Sub

    Friend Shared Sub ReportError(ex As Exception)
        ReportError(ex.Message, ex)
    End Sub
    ''' <exception cref="ArgumentException">Storage directory initialized already.</exception>
    Public Shared Sub Init()
        ' The flag is set before the setup runs, so later calls return at once even if this one
        ' throws.
        If _init Then Return
        _init = True
        ' User\AppData\Local\MicroVK
        Dim local = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim metricaFolder As String
        ' Debug builds write to a separate MetricaDebug folder under LocalApplicationData\MicroVK,
        ' keeping their data apart from release data.
        If MicroVKConst.IsDebug Then
            metricaFolder = Path.Combine(Path.Combine(local, "MicroVK"), "MetricaDebug")
        Else
            metricaFolder = Path.Combine(Path.Combine(local, "MicroVK"), "Metrica")
        End If

        If Not Directory.Exists(metricaFolder) Then Directory.CreateDirectory(metricaFolder)
        YandexMetricaFolder.SetCurrent(metricaFolder)
        SetCustomAppVersion()
        YandexMetrica.Config.CrashTracking = False
        ' Crash tracking is turned off, and sessions time out after five seconds.
        YandexMetrica.Config.SessionTimeout = New TimeSpan(0, 0, 5)
    End Sub

    Public Shared Sub Activate(apiKey As String)
        SetCustomAppVersion()
        YandexMetrica.Activate(apiKey)
    End Sub

    Public Shared Sub ReportUnhandledException(exception As Exception)
        YandexMetrica.ReportUnhandledException(exception)
        ShowError(exception)
    End Sub

    Private Shared Sub ShowError(exception As Exception)
    End Sub

    Public Shared Sub SetCustomAppVersion()
        YandexMetrica.Config.CustomAppVersion = DeploymentManager.RawVersion
    End Sub
#End Region

End Class
