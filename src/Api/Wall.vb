' Wraps the wall API methods: each async function builds a name/value parameter table, passes it
' with the method name to MicroVkApi.GetResponse, and awaits with ConfigureAwait(False) so the
' continuation does not resume on the caller's context. Message text goes through UrlEncode, while
' other strings are sent as given. GetById and GetComments request extended=1 and pass the
' returned items, together with the profiles and groups that came with them, to ApiHelper before
' returning only the items.
Imports System.Collections.Generic
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients


Namespace Api
    Public Class Wall
        Inherits VkClientBase

        ''' <summary>
        ''' Result type shared by Post and Repost.
        ''' </summary>
        Public Class WallPostResponse
            Public Property success As Integer
            Public Property post_id As Integer
            Public Property reposts_count As Integer
            Public Property likes_count As Integer
        End Class

        ''' <summary>
        ''' For an Int32 parameter, Nothing means 0, so by default reply_to_comment goes through
        ''' ToEmptyStringIfZero with a value of 0, like the other zero defaults in this class.
        ''' </summary>
        Public Async Function CreateComment(owner_id As Int32, post_id As Int32, Optional message As String = "", Optional reply_to_comment As Int32 = Nothing, Optional attachments As String = "", Optional sticker_id As String = "", Optional from_group As String = "") As Task(Of CommentId)
            Return Await MicroVkApi.GetResponse(Of CommentId)("wall.createComment", {
                {"owner_id", owner_id.ToString()},
                {"post_id", post_id.ToString()},
                {"message", message.UrlEncode()},
                {"reply_to_comment", reply_to_comment.ToEmptyStringIfZero()},
                {"attachments", attachments},
                {"sticker_id", sticker_id},
                {"from_group", from_group}
                                                                                        }, False, 0).ConfigureAwait(False)

        End Function

        ''' <summary>
        ''' Only one call is made, with a fixed count of 100, and the whole list wrapper is returned
        ''' as received, with no ApiHelper processing.
        ''' </summary>
        Public Async Function [Get](owner_id As String) As Task(Of ExVKList(Of ApiTypes.wall_post))
            Return Await MicroVkApi.GetResponse(Of ExVKList(Of ApiTypes.wall_post))("wall.get", {
                {"count", "100"},
                {"extended", "1"},
                {"owner_id", owner_id}
                                                                                                }, False, 0).ConfigureAwait(False)
        End Function

        Public Async Function GetById(posts As String) As Task(Of List(Of ApiTypes.wall_post))
            Dim res = Await MicroVkApi.GetResponse(Of ExVKList(Of ApiTypes.wall_post))("wall.getById", {
                {"posts", posts},
                {"extended", "1"}
                                                                                    }, False, 0).ConfigureAwait(False)
            ' A missing response returns Nothing rather than an empty list, so callers must check
            ' for it.
            If res Is Nothing Then Return Nothing
            ApiHelper.ProcessingWallPosts(res?.items?.ToList(), res?.profiles, res?.groups)
            ' Lookup tables are keyed by id, and ToDictionary throws if an id appears twice; when
            ' profiles or groups is Nothing, the table stays Nothing and the later ?. lookups give
            ' Nothing.
            Dim userProfiles = res?.profiles?.ToDictionary(Function(profile) profile.id)
            Dim groups = res?.groups?.ToDictionary(Function(group) group.id)
            For Each item In res?.items
                ' A positive from_id names a user profile. Otherwise the id is negated to find a
                ' group, so from_id -42 looks up group 42, and 0 looks up group 0.
                If item.from_id > 0 Then
                    item.source_name = userProfiles?.GetSafeValue(item.from_id)?.full_name
                Else
                    item.source_name = groups?.GetSafeValue(-item.from_id)?.name
                End If
            Next
            Return res?.items
        End Function


        ''' <summary>
        ''' Zero values for offset, start_comment_id and count all go through ToEmptyStringIfZero.
        ''' </summary>
        Public Async Function GetComments(owner_id As String, post_id As String, Optional offset As Int32 = 0, Optional start_comment_id As Int32 = 0, Optional count As Integer = 50) As Task(Of List(Of ApiTypes.comment))
            Dim res = Await MicroVkApi.GetResponse(Of ExVKList(Of ApiTypes.comment))("wall.getComments", {
                {"owner_id", owner_id},
                {"post_id", post_id},
                {"offset", offset.ToEmptyStringIfZero()},
                {"start_comment_id", start_comment_id.ToEmptyStringIfZero()},
                {"extended", "1"},
                {"need_likes", "1"},
                {"count", count.ToEmptyStringIfZero()}
                                                                                    }, False, 0).ConfigureAwait(False)
            ' ApiHelper runs only on a non-null response, and in that case the processed items are
            ' returned.
            If res IsNot Nothing Then ApiHelper.ProcessingComments(res.items, res.profiles, res.groups)
            Return res?.items
        End Function


        ''' <summary>
        ''' No owner_id is sent, so the request carries only the message and attachments.
        ''' </summary>
        Public Async Function Post(message As String, attachments As String) As Task(Of WallPostResponse)
            Return Await MicroVkApi.GetResponse(Of WallPostResponse)("wall.post", {
                {"message", message.UrlEncode()},
                {"attachments", attachments}
                                                                         }, False, 0).ConfigureAwait(False)
        End Function

        ''' <summary>
        ''' group_id defaults to an empty string and is sent as given.
        ''' </summary>
        Public Async Function Repost([object] As String, message As String, Optional group_id As String = "") As Task(Of WallPostResponse)
            Return Await MicroVkApi.GetResponse(Of WallPostResponse)("wall.repost", {
                {"object", [object]},
                {"message", message.UrlEncode()},
                {"group_id", group_id}
                                                                         }, False, 0).ConfigureAwait(False)
        End Function

        ''' <summary>
        ''' The response is read as a plain Integer rather than a response object.
        ''' </summary>
        Public Async Function Edit(owner_id As String, post_id As String, message As String, attachments As String) As Task(Of Integer)
            Return Await MicroVkApi.GetResponse(Of Integer)("wall.edit", {
                {"owner_id", owner_id},
                {"post_id", post_id},
                {"message", message.UrlEncode()},
                {"attachments", attachments}
                                                                         }, False, 0).ConfigureAwait(False)
        End Function
    End Class
End Namespace
