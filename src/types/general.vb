' Holds response shapes: a comment count with posting permission, and search hints paired with
' users.
Namespace types
    Public Class commentList
        Public Property count As Integer
        Public Property can_post As Boolean
    End Class

    Friend Class ExecuteSearchGetHints
        Public Property hints As List(Of SearchHints)
        Public Property users As user()
    End Class
End Namespace
