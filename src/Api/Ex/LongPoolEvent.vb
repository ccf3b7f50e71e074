Imports MicroVK.ApiTypes
Imports Newtonsoft.Json.Linq

Namespace Api.Ex.LongPoolEvents
    ''' <summary>
    ''' One long-poll event, parsed from its update array by ServerUpdate.
    ''' </summary>
    Public Class LongPoolEvent
        Inherits ServerUpdate

        Public Sub New(raw As JToken)
            MyBase.New(raw)
        End Sub

        Friend Shared Function GetEvent(raw As JToken, updates As LongPoolServerUpdates) As LongPoolEvent
            Return New LongPoolEvent(raw)
        End Function
    End Class
End Namespace
