Imports MicroVK.Api.Ex.ApiClients

Namespace Api
''' <summary>
''' The video.* methods; the program calls none of them yet.
''' </summary>
Public Class Video
    Inherits VkClientBase
End Class
End Namespace
