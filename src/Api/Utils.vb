Imports MicroVK.Api.Ex.ApiClients

Namespace Api
''' <summary>
''' The utils.* methods; the program calls none of them yet.
''' </summary>
Public Class Utils
    Inherits VkClientBase
End Class
End Namespace
