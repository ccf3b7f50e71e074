' Wraps the VK audio.* API methods. Each function puts its arguments into name/value pairs, calls
' MicroVkApi.GetResponse with the method name and that list, and awaits the response as the
' requested type. Every call passes the same trailing False, 0. The class keeps no state of its
' own.
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Imports Newtonsoft.Json.Linq

Namespace Api

    Public Class Audio
        Inherits VkClientBase

        Public Async Function [Get](Optional offset As String = "") As Task(Of VKList(Of ApiTypes.audio))
            ' The page size is fixed at 100, so callers page through results by raising offset.
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.audio))("audio.get", {{"offset", offset}, {"count", "100"}}, False, 0)
        End Function

        Public Async Function GetById([audios] As String) As Task(Of VKList(Of ApiTypes.audio))
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.audio))("audio.getById", {{"audios", [audios]}}, False, 0)
        End Function

        Public Async Function GetLyrics([lyrics_id] As String) As Task(Of String)
            Dim lyrics As JToken = Await MicroVkApi.GetResponse(Of JToken)("audio.getLyrics", {{"lyrics_id", [lyrics_id]}}, False, 0)
            ' A missing response gives an empty string instead of Nothing, so callers can show the
            ' result directly.
            If lyrics Is Nothing Then Return ""
            ' Only the "text" field is returned; any other fields in the response are dropped.
            Return lyrics.Item("text").ToString()
        End Function

        Public Async Function [Search](q As String, Optional offset As String = "") As Task(Of VKList(Of ApiTypes.audio))
            ' Only q is URL-encoded here, and auto_complete is always sent as "1".
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.audio))("audio.search", {{"q", q.UrlEncode()}, {"auto_complete", "1"}, {"offset", offset}}, False, 0)
        End Function

        Public Async Function Add(audioId As String, ownerId As String) As Task(Of JToken)
            Return Await MicroVkApi.GetResponse(Of JToken)("audio.add", {{"audio_id", audioId}, {"owner_id", ownerId}}, False, 0)
        End Function

        Public Async Function GetPopular(Optional [genre_id] As String = "", Optional [only_eng] As String = "", Optional [offset] As String = "") As Task(Of Collections.ObjectModel.ObservableCollection(Of ApiTypes.audio))
            ' This response is read as a plain ObservableCollection rather than a VKList.
            Return Await MicroVkApi.GetResponse(Of Collections.ObjectModel.ObservableCollection(Of ApiTypes.audio))("audio.getPopular", {{"genre_id", [genre_id]}, {"only_eng", [only_eng]}, {"offset", [offset]}}, False, 0)
        End Function

        Public Async Function SetBroadcast(audio As String) As Task(Of JToken)
            Return Await MicroVkApi.GetResponse(Of JToken)("audio.setBroadcast", {{"audio", audio}}, False, 0)
        End Function

        Public Async Function GetRecommendations(Optional offset As String = "", Optional target_audio As String = "",
                                                 Optional shuffle As String = "") As Task(Of VKList(Of ApiTypes.audio))
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.audio))("audio.getRecommendations", {{"offset", offset}, {"target_audio", target_audio}, {"shuffle", shuffle}}, False, 0)
        End Function
    End Class
End Namespace
