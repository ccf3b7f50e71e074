Imports MicroVK.Api.Ex.ApiClients

Namespace Api.Ex
    ''' <summary>
    ''' Reads the client's long-poll server. MaxMsgId is the highest message id seen so far.
    ''' </summary>
    Public Class LongPollServerParser
        Inherits VkClientBase

        Public Property MaxMsgId As Integer
    End Class
End Namespace
