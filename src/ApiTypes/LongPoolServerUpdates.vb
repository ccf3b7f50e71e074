' Holds one long-poll response: the ts and pts markers, a failed code, version bounds and the raw
' updates token. UpdateInfo turns that token into typed events. It must run only after updates is
' filled, because it loops over the token directly and For Each over Nothing throws.
Imports System.Collections.Generic
Imports Newtonsoft.Json.Linq
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.Api.Ex.LongPoolEvents

Namespace ApiTypes
    Class LongPoolServerUpdates
        Inherits VkClientBase

        Public Property ts As String
        Public Property failed As Integer
        Public Property min_version As Integer
        Public Property max_version As Integer
        Public Property pts As String

        Public Property updates As JToken
            Get
                Return _updates
            End Get
            Set(value As JToken)
                _updates = value
            End Set
        End Property

        Public infos As List(Of LongPoolEvent)

        ''' <summary>
        ''' Stores the client on the base class before any event is built, so each
        ''' LongPoolEvent.GetEvent call gets a parent that already has it.
        ''' </summary>
        Public Sub UpdateInfo(vkClient As VKClient)
            Client = vkClient
            ' A new list is made on each call, so earlier events are dropped and the order follows
            ' updates.
            infos = New List(Of LongPoolEvent)
            For Each update In updates
                infos.Add(LongPoolEvent.GetEvent(update, Me))
            Next
        End Sub


        Private _updates As JToken
    End Class
End Namespace
