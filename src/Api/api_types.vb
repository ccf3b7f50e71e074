' Wraps a few remote API calls and declares plain data classes for response data. Storage and
' Store inherit VkClientBase and send a method name with key-value parameters through
' MicroVkApi.GetResponse, which returns the reply as the requested type. The other classes only
' hold properties to be filled from responses.
Imports System.Threading.Tasks
Imports MicroVK.ApiTypes
Imports MicroVK.Api.Ex.ApiClients
Imports Newtonsoft.Json.Linq

Namespace Api

Public Class Storage : Inherits VkClientBase

    ''' <summary>
    ''' Turns the reply into text with ToString; any exception is reported to MetricaManager and the
    ''' call returns Nothing, so callers must handle Nothing.
    ''' </summary>
    Async Function [Get](key As String) As Task(Of String)
        Try
            Return (Await Me.MicroVkApi.GetResponse(Of JToken)("storage.get", {
                        {"key", key}
                    }, False, 0)).ToString()
        Catch ex As Exception
            MetricaManager.ReportError(ex.Message, ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Unlike Get, exceptions are not caught here and reach the caller; only the value goes through
    ''' NetHelper.UrlEncode, the key is sent as is.
    ''' </summary>
    Async Function [Set](key As String, value As String) As Task(Of Integer)
        Return (Await Me.MicroVkApi.GetResponse(Of Integer)("storage.set", {
                    {"key", key},
                    {"value", NetHelper.UrlEncode(value)}
                }, False, 0))
    End Function
End Class



Public Class Store : Inherits VkClientBase
    ''' <summary>
    ''' Requests only purchased sticker products, with extended data.
    ''' </summary>
    Async Function GetProducts() As Task(Of VKList(Of Product))
        Return (Await MicroVkApi.GetResponse(Of VKList(Of Product))("store.getProducts", {
                    {"type", "stickers"},
                    {"filters", "purchased"},
                    {"extended", "1"}
                    }, False, 0))
    End Function
End Class

Public Class geo
    Public Property type As String
    Public Property coordinates As coordinate
    Public Property place As place
End Class

Public Class coordinate
    Public Property latitude As String
    Public Property longitude As String

End Class

Public Class pinned_message

    Public Property id As Integer

    Public Property [date] As Integer

    Public Property from_id As Integer

    Public Property text As String

    Public Property geo As geo

    Public Property fwd_messages As message()
End Class

Public Class push_settings
    Public Property disabled_until As Integer
    Public Property disabled_forever As Boolean
    Public Property no_sound As Boolean
End Class


Public Class peer
    Public Property id As Integer
    Public Property type As peer_type
    Public Property local_id As Integer
End Class

Public Class conversation_photo
    Public Property photo_50 As String
    Public Property photo_100 As String
    Public Property photo_200 As String
End Class

End Namespace
