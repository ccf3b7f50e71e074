' Stand-in for the Yandex.Metrica library (an analytics service), which is not served here. This
' plain stand-in keeps its settings and sends nothing anywhere; reports go to the debug output.
Namespace Yandex.Metrica
    Public Class YandexMetricaConfig
        Public Property CrashTracking As Boolean
        Public Property SessionTimeout As TimeSpan
        Public Property CustomAppVersion As Version
    End Class

    Public NotInheritable Class YandexMetrica
        Public Shared ReadOnly Property Config As New YandexMetricaConfig

        Public Shared Sub Activate(apiKey As String)
        End Sub

        Public Shared Sub ReportEvent(name As String, Optional json As String = Nothing)
            Diagnostics.Debug.WriteLine("event " & name & " " & json)
        End Sub

        Public Shared Sub ReportError(message As String, exception As Exception)
            Diagnostics.Debug.WriteLine("error " & message & " " & exception?.ToString())
        End Sub

        Public Shared Sub ReportUnhandledException(exception As Exception)
            Diagnostics.Debug.WriteLine("unhandled " & exception?.ToString())
        End Sub
    End Class

    Public NotInheritable Class YandexMetricaFolder
        Public Shared Sub SetCurrent(path As String)
        End Sub
    End Class
End Namespace
