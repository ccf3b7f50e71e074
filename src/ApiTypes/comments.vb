Namespace ApiTypes
    ''' <summary>
    ''' The comment count of a post and whether the user may comment.
    ''' </summary>
    Public Class comments
        Public Property count As Integer
        Public Property can_post As Integer
    End Class
End Namespace
