Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

Namespace Api
Public Class Users
    Inherits VkClientBase

    ''' <summary>
    ''' users.get for a comma-separated list of ids (the signed-in user when empty), with the
    ''' extra fields given as a comma-separated list.
    ''' </summary>
    Public Async Function [Get](Optional user_ids As String = "", Optional fields As String = "") As Task(Of user())
        Return Await [Get](Of user)(user_ids, fields)
    End Function

    ''' <summary>
    ''' users.get read as T, e.g. user_info for a profile with the fields it declares.
    ''' </summary>
    Public Async Function [Get](Of T As user)(Optional user_ids As String = "", Optional fields As String = "") As Task(Of T())
        Return Await MicroVkApi.GetResponse(Of T())("users.get", {{"user_ids", user_ids}, {"fields", fields}}, False, 0)
    End Function
End Class
End Namespace
