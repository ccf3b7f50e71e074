Imports MicroVK.Api.Ex.ApiClients

Namespace Api
''' <summary>
''' The status.* methods; the program calls none of them yet.
''' </summary>
Public Class Status
    Inherits VkClientBase
End Class
End Namespace
