''' <summary>
''' Empty class with no members or behavior.
''' </summary>
Public Class PostWithCommentViewControl

End Class
