' Data shape for a comment: author, reply target, text, date and likes, plus whatever
' SetDockAttachments adds.
Namespace ApiTypes

    Public Class comment
        Inherits SetDockAttachments


        Property reply_to_user_name As String
        Property from_photo As String
        Property id As Integer
        Property from_id As Integer
        Property [date] As String
        Property text As String
        Property reply_to_user As Integer
        Property reply_to_comment As Integer
        Property from_name As String
        Property likes As likes
        Property reply_to_user_first_name As String
        Property from_first_name As String

        ''' <summary>
        ''' A plain auto-property, so changing it raises no change notification.
        ''' </summary>
        Public Property isCompact As Boolean

    End Class

End Namespace
