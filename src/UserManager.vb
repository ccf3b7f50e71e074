' Caches users and groups in memory, keyed by id. Add overwrites an existing entry, so the latest
' data wins. Groups are stored and looked up by absolute id, so -15 and 15 find the same group.
' The AddRange and AddUsersAndGroups methods skip a null list or a null item. UpdateOnline changes
' the cached status and refreshes the open dialog page when that user is its subject.
Imports MicroVK.ApiTypes
Imports MicroVK.Api.Ex.ApiClients
Imports WPFSoundVisualizationLib
Public Class UserManager
    Private Shared ReadOnly UsersDictionary As New Dictionary(Of Integer, user)
    Private Shared ReadOnly GroupsDictionary As New Dictionary(Of Integer, group)

    Public Shared Sub Add(ByVal user As user)
        If user Is Nothing Then Return
        UsersDictionary(user.id) = user
    End Sub

    ''' <summary>
    ''' Private, so groups enter the cache only through AddRange.
    ''' </summary>
    Private Shared Sub Add(ByVal group As group)
        If group Is Nothing Then Return
        GroupsDictionary(group.id) = group
    End Sub

    Public Shared Function Contains(ByVal id As Integer) As Boolean
        Return UsersDictionary.ContainsKey(id)
    End Function

    Public Shared Function ContainsGroup(ByVal group_id As Integer) As Boolean
        Return GroupsDictionary.ContainsKey(Math.Abs(group_id))
    End Function

    Public Shared Function [Get](ByVal id As Integer) As user
        If id > 0 Then
            Return GetUser(id)
        Else
            Return GetUser(id)
        End If
    End Function

    Public Shared Function GetUser(ByVal user_id As Integer) As user
        If Contains(user_id) Then
            Return UsersDictionary(user_id)
        End If

        Return Nothing
    End Function

    Public Shared Function GetGroup(ByVal group_id As Integer) As group
        ' Negative ids are flipped first. Example: -15 looks up key 15.
        group_id = Math.Abs(group_id)
        If ContainsGroup(group_id) Then
            Return GroupsDictionary(group_id)
        End If

        Return Nothing
    End Function

    Public Shared Sub AddRange(ByVal users As IEnumerable(Of user))
        If users Is Nothing Then Return

        For Each user In users
            Add(user)
        Next
    End Sub

    Public Shared Sub AddRange(ByVal groups() As group)
        If groups Is Nothing Then Return

        For Each group In groups
            Add(group)
        Next
    End Sub

    Public Shared Sub UpdateOnline(ByVal user_id As Integer, ByVal online As Boolean)
        Dim user As user = GetUser(user_id)

        If user IsNot Nothing Then
            user.online = online
        End If

        ' Only a positive current id can match, so an id of 0 never triggers a refresh. The page
        ' update is queued on the main window's dispatcher so it runs on that window's thread.
        If ApiClient.CurrentManagers.MessagesManager.CurrentUserId > 0 AndAlso ApiClient.CurrentManagers.MessagesManager.CurrentUserId = user_id Then
            MyWindow1.Dispatcher.BeginInvoke(Sub() UpdatePageMessageStatus(user_id, 0, ""))
        End If
    End Sub

    Public Shared Sub AddUsersAndGroups(ByVal vkList As vk_list)
        AddRange(vkList?.profiles)
        AddRange(vkList?.groups)
    End Sub

    Public Shared Sub AddUsersAndGroups(ByVal vkList As ExVKList(Of message))
        AddRange(vkList?.profiles)
        AddRange(vkList?.groups)
    End Sub
End Class
