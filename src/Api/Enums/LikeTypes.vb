Namespace Api.Enums
    ''' <summary>
    ''' What a like is for. The names match NewsTypes, which is converted to this by name.
    ''' </summary>
    Public Enum LikeTypes
        post
        comment
        photo
        note
        audio
        video
        photo_comment
    End Enum
End Namespace
