' Adds or removes likes through likes.add and likes.delete. LikeToggle chooses one of the two from
' the cached user_likes flag, then writes the server's new count back into that same likes object.
Namespace Api
Public Class Likes
    Inherits MicroVK.Api.Ex.ApiClients.VkClientBase

    Public Async Function Add(type As Enums.LikeTypes, owner_id As Integer, item_id As Integer, Optional access_key As String = "") As Task(Of LikesCount)
        ' The enum name from type.ToString is sent, and the ids are sent as decimal strings.
        Return Await MicroVkApi.GetResponse(Of LikesCount)("likes.add", {{"type", type.ToString}, {"item_id", item_id.ToString}, {"owner_id", owner_id.ToString}, {"access_key", access_key}}, False, 0)
    End Function
    Public Async Function Delete(type As Enums.LikeTypes, owner_id As Integer, item_id As Integer, Optional access_key As String = "") As Task(Of LikesCount)
        Return Await MicroVkApi.GetResponse(Of LikesCount)("likes.delete", {{"type", type.ToString}, {"item_id", item_id.ToString}, {"owner_id", owner_id.ToString}, {"access_key", access_key}}, False, 0)
    End Function

    ''' <summary>
    ''' Does nothing when likes is Nothing, and leaves the object unchanged if the call returns no
    ''' usable result.
    ''' </summary>
    Public Async Function LikeToggle(likes As ApiTypes.likes, type As Enums.LikeTypes, owner_id As Integer, item_id As Integer) As Task
        If likes IsNot Nothing Then
            If likes.user_likes Then
                Dim result = Await Delete(type, owner_id, item_id)
                ' A count of zero is accepted here, because removing the only like, for example 1
                ' to 0, is a valid outcome.
                If result IsNot Nothing AndAlso result.likes >= 0 Then
                    likes.user_likes = False
                    likes.count = result.likes
                End If
            Else
                Dim result = Await Add(type, owner_id, item_id)
                ' The count must be positive, because a successful add includes the caller's own
                ' like, so a null or zero result leaves the state untouched.
                If result IsNot Nothing AndAlso result.likes > 0 Then
                    likes.user_likes = True
                    likes.count = result.likes
                End If
            End If
        End If
    End Function
End Class
End Namespace
