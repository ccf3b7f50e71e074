' Holds a write-permission result as an allowed flag and an integer reason.
Namespace Api
    Public Class can_write
        Public Property allowed As Boolean

        Public Property reason As Integer

    End Class
End Namespace
