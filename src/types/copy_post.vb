' Holds a copied post's source, owner, post id, date, text and owner name.
Namespace types
Public Class copy_post
    Inherits SetDockAttachments
    Property type As String
    Property source_id As Integer
    Property owner_id As Integer
    Property [date] As Integer
    Property post_id As Integer
    Property text As String
    Property owner_name As String
End Class
End Namespace
