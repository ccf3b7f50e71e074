Namespace Api.Enums
    ''' <summary>
    ''' Whose a search hint is: a person, a community or a chat.
    ''' </summary>
    Public Enum FromTypes
        profile
        group
        chat
    End Enum
End Namespace
