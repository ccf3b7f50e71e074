' Static wrappers over WebUtility URL encoding, Task.Run and Task.Delay.
Imports System.Net
Imports System.Threading
Imports System.Threading.Tasks

Public Class NetHelper

    Public Shared Function UrlEncode(url As String) As String
        Return WebUtility.UrlEncode(url)
    End Function

    Public Shared Function UrlDecode(url As String) As String
        Return WebUtility.UrlDecode(url)
    End Function

    Public Shared Function RunTask(action As Action) As Task
        Return Task.Run(action)
    End Function

    ''' <summary>
    ''' The default token can never be cancelled; when a supplied token is cancelled, the awaited
    ''' task throws TaskCanceledException.
    ''' </summary>
    Public Shared Async Function Delay(ByVal dueTime As Integer, Optional ByVal cancellationToken As CancellationToken = Nothing) As Task
        Await Task.Delay(dueTime, cancellationToken)
    End Function
End Class
