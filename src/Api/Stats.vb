Imports MicroVK.Api.Ex.ApiClients

Namespace Api
''' <summary>
''' The stats.* methods; the program calls none of them yet.
''' </summary>
Public Class Stats
    Inherits VkClientBase
End Class
End Namespace
