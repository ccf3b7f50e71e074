' Wraps several VK group API methods as async calls. Each method sends a method name and a table
' of string parameters to MicroVkApi.GetResponse and returns the response parsed as the type given
' in its generic argument. Optional arguments are sent as empty strings when unset, and a False
' extended flag is sent as "" rather than "0".
Imports MicroVK.Api.Ex

Namespace Api
Public Class Groups
    Inherits MicroVK.Api.Ex.ApiClients.VkClientBase
    ''' <summary>
    ''' Passed as the filter parameter of Get through ToVKEnum, and none is Get's default.
    ''' </summary>
    Public Enum GetFilter
        admin
        editor
        moder
        groups
        publics
        events
        none
    End Enum
    Public Async Function IsMember(group_id As String) As Task(Of Boolean)
        Return Await MicroVkApi.GetResponse(Of Boolean)("groups.isMember", {{"group_id", group_id}}, False, 0)
    End Function
    Public Async Function [Get](Optional user_id As String = "", Optional extended As Boolean = False, Optional filter As GetFilter = GetFilter.none) As Task(Of VKList(Of ApiTypes.group))
        ' Only a True extended flag sends "1"; otherwise the value is an empty string.
        Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.group))("groups.get", {{"user_id", user_id}, {"extended", If(extended, "1", "")}, {"filter", filter.ToVKEnum}}, False, 0)
    End Function
    Public Async Function GetById(Optional group_id As String = "", Optional extended As Boolean = False, Optional fields As Enums.fields() = Nothing) As Task(Of ApiTypes.group())
        Return Await MicroVkApi.GetResponse(Of ApiTypes.group())("groups.getById", {{"group_id", group_id}, {"extended", If(extended, "1", "")}, {"fields", fields.ToVKEnums}}, False, 0)
    End Function
    Public Async Function GetMembers(group_id As String) As Task(Of VKList(Of ApiTypes.user))
        ' The photo_100 field and the time_desc sort are fixed here, so callers cannot change the
        ' fields or the order of the members returned.
        Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.user))("groups.getMembers", {{"group_id", group_id}, {"fields", "photo_100"}, {"sort", "time_desc"}}, False, 0)
    End Function
    Public Async Function Join(group_id As String) As Task(Of Integer)
        Return Await MicroVkApi.GetResponse(Of Integer)("groups.join", {{"group_id", group_id}}, False, 0)
    End Function
End Class
End Namespace
