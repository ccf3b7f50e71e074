Namespace Api.Ex
    ''' <summary>
    ''' The pop-up notification types under the names the converters use; the values are the type
    ''' codes the settings are named by (NColor3 …). other is a notice of the program's own.
    ''' </summary>
    Public Enum VkNotificationType
        other = 0
        text_in_ls = 3
        text_in_chat = 4
        sended_ok = 41
        invite_in_chat = 8
        kick_from_chat = 9
        get_like = 61
        copy_post = 62
    End Enum
End Namespace
