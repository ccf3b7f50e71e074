' A copied post with source, owner, post id, integer date and text, splitting its attachments
' through SetDockAttachments.
Namespace ApiTypes
Public Class copy_post
        Inherits SetDockAttachments

        Public Property type As String
        Public Property source_id As Integer
        Public Property owner_id As Integer
        Public Property [date] As Integer
        Public Property post_id As Integer
        Public Property text As String
        Public Property owner_name As String

    End Class
End Namespace
