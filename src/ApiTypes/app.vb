' Holds a single value, the app's member count.
Namespace ApiTypes
Public Class app
    Public Property members_count As Integer

End Class
End Namespace
