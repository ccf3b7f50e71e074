Namespace ApiTypes
    ''' <summary>
    ''' The kinds of item in the VK notification feed (notifications.get), by the names VK sends.
    ''' </summary>
    Public Enum NotificationType
        follow
        friend_accepted
        mention
        mention_comments
        wall
        wall_publish
        comment_post
        comment_photo
        comment_video
        reply_comment
        reply_comment_photo
        reply_comment_video
        reply_comment_market
        reply_topic
        like_post
        like_comment
        like_photo
        like_video
        like_comment_photo
        like_comment_video
        like_comment_topic
        copy_post
        copy_photo
        copy_video
        mention_comment_photo
        mention_comment_video
    End Enum
End Namespace
