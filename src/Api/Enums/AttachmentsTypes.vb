Namespace Api.Enums
    ''' <summary>
    ''' The attachment kinds VK names in attachment.type; a name not listed reads as none.
    ''' </summary>
    Public Enum AttachmentsTypes
        none
        photo
        video
        audio
        doc
        link
        market
        wall
        wall_reply
        sticker
        gift
        poll
        [call]
        post
    End Enum
End Namespace
