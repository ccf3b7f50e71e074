' Groups the managers tied to a client.
Imports MicroVK.Managers.MessagesManager
Imports MicroVK.Api.Ex.ApiClients

Public Class VKManagers
    Inherits VkClientBase

#Region "Managers"
    Public Property MessagesManager As MessagesManager
        Get
            ' The manager is built on first read with the Client at that moment; if Client is
            ' still Nothing, the manager keeps Nothing.
            If _MessagesManager Is Nothing Then _MessagesManager = New MessagesManager With {.Client = Client}
            Return _MessagesManager
        End Get
        Set(value As MessagesManager)
            _MessagesManager = value
        End Set
    End Property
    Private _MessagesManager As MessagesManager

#End Region


End Class
