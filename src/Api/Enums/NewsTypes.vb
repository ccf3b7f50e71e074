Namespace Api.Enums
    ''' <summary>
    ''' The type of a news or wall item. post is 0, so a wall post that names no type is a post.
    ''' </summary>
    Public Enum NewsTypes
        post
        photo
        photo_tag
        wall_photo
        [friend]
        note
        audio
        video
    End Enum
End Namespace
