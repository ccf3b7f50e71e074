' Stand-in for the Knapcode.TorSharp library, which is not served here. The real library unpacks
' and runs the Tor and Privoxy programs; this plain stand-in keeps their settings and starts no
' program, so a proxy that points at it finds nothing listening and the caller's request fails.
Namespace Knapcode.TorSharp
    Public Enum ToolRunnerType
        Simple
        VirtualDesktop
    End Enum

    Public Class TorSharpPrivoxySettings
        Public Property Port As Integer
    End Class

    Public Class TorSharpTorSettings
        Public Property SocksPort As Integer
        Public Property ControlPort As Integer
        Public Property ControlPassword As String
    End Class

    Public Class TorSharpSettings
        Public Property ZippedToolsDirectory As String
        Public Property ExtractedToolsDirectory As String
        Public Property PrivoxySettings As New TorSharpPrivoxySettings
        Public Property TorSettings As New TorSharpTorSettings
        Public Property ToolRunnerType As ToolRunnerType
    End Class

    Public Class TorSharpProxy
        Public Sub New(settings As TorSharpSettings)
        End Sub

        Public Function ConfigureAndStartAsync() As Threading.Tasks.Task
            Return Threading.Tasks.Task.CompletedTask
        End Function

        Public Sub [Stop]()
        End Sub
    End Class
End Namespace
