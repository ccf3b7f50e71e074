' Wraps the friends methods of the VK API for callers. Each function packs its arguments into
' name/value pairs and awaits MicroVkApi.GetResponse, typed to the shape it expects back. Every
' call passes the same trailing False and 0. The functions share no state, so they can be called
' in any order.
Imports System.Collections.ObjectModel
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.Api.Ex

Namespace Api
    Public Class Friends
        Inherits VkClientBase
        Public Async Function [Get](Optional user_id As String = "", Optional offset As String = "", Optional count As String = "", Optional fields As Enums.fields() = Nothing, Optional name_case As String = "", Optional list_id As Integer = 0, Optional [order] As String = "hints") As Task(Of VKList(Of ApiTypes.user))
            ' A list_id of 0 is sent as an empty string, so 0 works as "no list". The order
            ' parameter defaults to "hints".
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.user))("friends.get", {{"fields", fields.ToVKEnums()}, {"order", [order]}, {"user_id", user_id}, {"offset", offset}, {"count", count}, {"name_case", name_case}, {"list_id", If(list_id = 0, "", list_id.ToString)}}, False, 0)
        End Function

        Public Async Function GetOnline(user_id As String, Optional offset As String = "") As Task(Of ObservableCollection(Of ApiTypes.user))

            ' Order is "hints" only for the signed-in user's own id, otherwise "random". If MyUser
            ' is Nothing, VB compares user_id with Nothing as with "", so only an empty user_id
            ' gets "hints".
            Return Await MicroVkApi.GetResponse(Of ObservableCollection(Of ApiTypes.user))("execute.FriendsOnline", {{"user_id", user_id}, {"order", If(user_id = OtherApi.MyUser?.id.ToString, "hints", "random")}, {"offset", offset}}, False, 0)

        End Function

        Public Async Function GetMutual(user_id As String, Optional offset As String = "") As Task(Of ObservableCollection(Of ApiTypes.user))
            ' Calls a server-side execute script, not a plain friends method.
            Return Await MicroVkApi.GetResponse(Of ObservableCollection(Of ApiTypes.user))("execute.FriendGetMutual", {{"user_id", user_id}, {"offset", offset}}, False, 0)
        End Function

        Public Async Function GetLists() As Task(Of VKList(Of ApiTypes.FriendListItem))
            ' System lists are always requested.
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.FriendListItem))("friends.getLists", {{"return_system", "1"}}, False, 0)
        End Function

        Public Async Function EditList(name As String, list_id As Integer, add_user_ids As List(Of Integer), delete_user_ids As List(Of Integer)) As Task(Of Integer)
            ' Ids are sent comma-joined, so a list of 5 and 9 goes out as "5,9".
            ' The name is encoded like every text the user types, so "&" or "+" in it arrive as typed.
            Return Await MicroVkApi.GetResponse(Of Integer)("friends.editList", {{"name", name.UrlEncode()}, {"list_id", list_id.ToString}, {"add_user_ids", add_user_ids.Join(",")}, {"delete_user_ids", delete_user_ids.Join(",")}}, False, 0)
        End Function

        Public Async Function Search(q As String) As Task(Of VKList(Of ApiTypes.user))
            ' Unlike Get's parameters, the query is URL-encoded first.
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.user))("friends.search", {{"q", q.UrlEncode()}}, False, 0)
        End Function
    End Class
End Namespace
