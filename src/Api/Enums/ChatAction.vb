Namespace Api.Enums
    ''' <summary>
    ''' Explicit numbers keep each action's value fixed; none = 0 is what an unset field holds.
    ''' </summary>
    Public Enum ChatAction
        none = 0
        chat_photo_update = 1
        chat_photo_remove = 2
        chat_create = 3
        chat_title_update = 4
        chat_invite_user = 5
        chat_kick_user = 6
    End Enum
End Namespace
