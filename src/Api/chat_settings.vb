Namespace Api
Public Class chat_settings
    Property members_count As Integer '/** Number of participants */,
    Property title As String '/** Conversation title */,
    Property pinned_message As pinned_message '/** A pinned message object. (see chat object model*) */,
    Property state As conversation_user_state '/** Current user status in the conversation */,
    Property photo As conversation_photo '/** Conversation photo URLs */,
    Property active_ids As Integer()
    ''' <summary>
    ''' Null active_ids stays null; otherwise at most the first four IDs, fewer if the list is
    ''' shorter.
    ''' </summary>
    ReadOnly Property chat_active4 As Integer()
        Get
            ' Take(4) on three IDs returns all three.
            Return If(active_ids Is Nothing, Nothing, active_ids.Take(4).ToArray)
            'User IDs to be displayed in the conversation interface (block with cropped avatars). Up to four items are returned.
        End Get
    End Property
    Property is_group_channel As Boolean '/** Information whether the conversation is a public community */
End Class
End Namespace
