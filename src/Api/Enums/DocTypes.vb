' Lists document categories; none is value zero, so an unset field defaults to it.
Namespace Api.Enums
    Public Enum DocTypes
        none
        text
        archive
        gif
        images
        audio
        video
        e_books
        unknown
    End Enum
End Namespace
