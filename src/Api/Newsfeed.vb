' Requests the news feed through MicroVkApi.GetResponse, hands its posts, profiles and groups to
' Ex.ApiHelper.ProcessingWallPosts, then returns the feed; also fetches feed lists.
Imports MicroVK.ApiTypes

Namespace Api

Public Class Newsfeed
    Inherits Ex.ApiClients.VkClientBase


    Public Async Function [Get](Optional parameters$ = "") As Task(Of NewsFeedVKList(Of wall_post))
        Dim wps As NewsFeedVKList(Of wall_post)

        wps = Await MicroVkApi.GetResponse(Of NewsFeedVKList(Of wall_post))("newsfeed.get", {{"", parameters}}, False, 0)

        ' Without a response, this returns Nothing before any post processing, so callers must
        ' check for Nothing.
        If wps Is Nothing Then Return Nothing

        Ex.ApiHelper.ProcessingWallPosts(wps.items?.ToList, wps.profiles, wps.groups)

        Return wps
    End Function


    Public Async Function GetLists() As Task(Of VKList(Of NewsList))
        Return Await MicroVkApi.GetResponse(Of VKList(Of NewsList))("newsfeed.getLists", Nothing, False, 0)
    End Function


End Class

End Namespace
