Imports MicroVK.ApiTypes
Imports Newtonsoft.Json.Linq

Namespace Api.Ex.LongPoolEvents
    ''' <summary>
    ''' One long-poll event, parsed from its update array by ServerUpdate; a message event also
    ''' keeps who wrote it (from_id, which the extra fields give for chats).
    ''' </summary>
    Public Class LongPoolEvent
        Inherits ServerUpdate

        Public from_id As Integer

        Public Sub New(raw As JToken)
            MyBase.New(raw)
            If type = Enums.LongPollEvent.NewMessage OrElse type = Enums.LongPollEvent.EditMessage Then
                from_id = user_id
                If raw.Count() > 6 AndAlso raw(6)("from") IsNot Nothing Then from_id = CInt(raw(6)("from"))
            End If
        End Sub

        Friend Shared Function GetEvent(raw As JToken, updates As LongPoolServerUpdates) As LongPoolEvent
            Return New LongPoolEvent(raw)
        End Function
    End Class
End Namespace
