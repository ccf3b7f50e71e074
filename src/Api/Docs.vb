' Wraps the VK API's document endpoints. Each method passes a method name and a two-column
' name/value array to MicroVkApi.GetResponse, then awaits the result deserialized as the requested
' type.
Imports System.Threading.Tasks
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

Namespace Api
Partial Public Class Docs
    Inherits VkClientBase

    ''' <summary>
    ''' Requests the messages upload server rather than a general one. The type argument is passed
    ''' through unencoded, unlike the arguments to Save.
    ''' </summary>
    Public Async Function GetUploadServer(type As String) As Task(Of UploadServer)
        Return Await MicroVkApi.GetResponse(Of UploadServer)("docs.getMessagesUploadServer", New String(,) {{"type", type}}, False, 0)
    End Function

    Public Async Function GetWallUploadServer() As Task(Of UploadServer)
        Return Await MicroVkApi.GetResponse(Of UploadServer)("docs.getWallUploadServer", Nothing, False, 0)
    End Function

    ''' <summary>
    ''' File, title and tags are URL-encoded; title and tags default to empty.
    ''' </summary>
    Public Async Function Save(file As String, Optional title As String = "", Optional tags As String = "") As Task(Of doc())
        Return Await MicroVkApi.GetResponse(Of doc())("docs.save ", New String(,) {{"file", NetHelper.UrlEncode(file)}, {"title", NetHelper.UrlEncode(title)}, {"tags", NetHelper.UrlEncode(tags)}}, False, 0)
    End Function

End Class
End Namespace
