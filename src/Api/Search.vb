Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

Namespace Api
Public Class Search
    Inherits VkClientBase

    ''' <summary>
    ''' search.getHints: people, communities and chats whose names start with q, from the given
    ''' sources (filters); search_global "1" also looks beyond the user's own contacts.
    ''' </summary>
    Public Async Function GetHints(q As String, Optional search_global As String = "", Optional filters As GetHintsFilters() = Nothing,
                                   Optional limit As Integer = 0, Optional fields As Enums.fields() = Nothing) As Task(Of IEnumerable(Of SearchHints))
        Dim hints = Await MicroVkApi.GetResponse(Of VKList(Of SearchHints))("search.getHints",
            {{"q", NetHelper.UrlEncode(q)}, {"search_global", search_global}, {"filters", filters.ToVKEnums()},
             {"limit", MyExtension.ToEmptyStringIfZero(limit)}, {"fields", fields.ToVKEnums()}}, False, 0)
        Return hints?.items
    End Function
End Class
End Namespace
