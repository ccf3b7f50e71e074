' Requests notifications through MicroVkApi.GetResponse and returns only the response's items
' array.
Imports MicroVK.ApiTypes
Namespace Api
Public Class Notifications
    Inherits Ex.ApiClients.VkClientBase

    Public Async Function [Get](Optional parameters$ = "") As Task(Of Notification())
        Dim nts = Await MicroVkApi.GetResponse(Of NotificationGet)("notifications.get", {{"", parameters}}, False, 0)
        ' This yields Nothing when no response arrived.
        Return If(nts Is Nothing, Nothing, nts.items)
    End Function

End Class
End Namespace
