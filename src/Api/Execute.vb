' Fetches a configuration object through the execute.getConfig call and deserializes the response
' into MicroVKConfig.
Imports MicroVK.Api.Ex.ApiClients
Imports System.Threading.Tasks

Namespace Api
Partial Public Class Execute
    Inherits VkClientBase

    Public Async Function GetConfig() As Task(Of MicroVKConfig)
        Return Await MicroVkApi.GetResponse(Of MicroVKConfig)("execute.getConfig", Nothing, False, 0)
    End Function

End Class
Public Class MicroVKConfig
    Public Property CurrentVersion As String
    Public Property DownloadLinks As String()
    Public Property DownloadSize As Integer
    ''' <summary>
    ''' isExe is a public field rather than a property, unlike the other members of this class.
    ''' </summary>
    Public isExe As Boolean
    Public Property IsActive As Boolean
End Class
End Namespace
