' Holds the number of views of a wall post.
Imports MicroVK.Api
Imports MicroVK.Attributes
Imports Newtonsoft.Json

Namespace ApiTypes
Public Class view

    Public Property count As Int32

End Class
End Namespace
