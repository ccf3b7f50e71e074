Imports MicroVK.Api
Imports MicroVK.Attributes
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

#Region "API_OTHER_NOTIFICATION" 'https://vk.com/dev/objects/notification

Namespace ApiTypes
''' <summary>
''' New typeOf message!
''' </summary>
''' <remarks></remarks>
Public Class message_action

    ''' <summary>
    ''' Message action type.
    ''' </summary>
    Public Property type As Enums.ChatActions
    ''' <summary>
    ''' Member ID (user or community) was affected by action
    ''' </summary>
    Public Property member_id As Integer
    ''' <summary>
    ''' Title of the chat
    ''' </summary>
    Public Property text As String
    Public Property message As String
    Public Property email As String
    Public Property photo As conversation_photo

End Class

Public Class NotificationGet

    Public Property items As Notification()
    Public Property profiles As user()
    Public Property groups As [group]()
    Public Property last_viewed As String

End Class

Public Class Notification

    Private _type As NotificationType

    Public Property type As NotificationType
        Get
            Return _type
        End Get
        Set(value As NotificationType)
            ' Only mention_comments has a side effect; every other type is just stored. Setting
            ' mention_comments again reconverts and replaces parent_post and feedback_comment.
            Select Case value
                Case NotificationType.follow 'Someone follows you
                Case NotificationType.friend_accepted 'Someone accepted your friend request
                Case NotificationType.mention 'Someone mentioned you in a post
                Case NotificationType.mention_comments 'Someone mentioned you in a comment
                    ' A payload not read yet converts to Nothing here; OnDeserialized converts again
                    ' once the whole item is read, whatever the order of its JSON fields.
                    parent_post = parent?.ToObject(Of parent_post)()
                    feedback_comment = feedback?.ToObject(Of comment)()

                Case NotificationType.wall 'New post on your wall
                Case NotificationType.wall_publish 'New post is pending approval on your wall

                Case NotificationType.comment_post 'Someone left a comment on your post
                Case NotificationType.comment_photo 'Someone left a comment on your photo
                Case NotificationType.comment_video 'Someone left a comment on your video
                Case NotificationType.reply_comment 'Someone replied to your comment in a post
                Case NotificationType.reply_comment_photo 'Someone replied to your comment on a photo
                Case NotificationType.reply_comment_video 'Someone replied to your comment on a video
                Case NotificationType.reply_comment_market 'Someone replied to your comment in the product review
                Case NotificationType.reply_topic 'Someone replied to your comment in a discussion

                Case NotificationType.like_post 'Someone liked your post
                Case NotificationType.like_comment 'Someone liked your comment
                Case NotificationType.like_photo 'Someone liked your photo
                Case NotificationType.like_video 'Someone liked your video
                Case NotificationType.like_comment_photo 'Someone liked your comment on a photo
                Case NotificationType.like_comment_video 'Someone liked your comment on a video
                Case NotificationType.like_comment_topic 'Someone liked your comment in a discussion

                Case NotificationType.copy_post 'Someone shared your post
                Case NotificationType.copy_photo 'Someone shared your photo
                Case NotificationType.copy_video 'Someone shared your video
                Case NotificationType.mention_comment_photo 'Someone mentioned you in a comment on a photo
                Case NotificationType.mention_comment_video 'Someone mentioned you in a comment on a video
            End Select
            ' The new type is stored only after the conversion, so a failed conversion leaves the
            ' previous type in place.
            _type = value
        End Set
    End Property

    <Runtime.Serialization.OnDeserialized>
    Private Sub OnDeserialized(context As Runtime.Serialization.StreamingContext)
        type = type
    End Sub

    Public Property feedback_comment As comment

    Public Property [date] As String
    ''' <summary>
    ''' Raw payloads stay as JObject because their shape depends on the notification type and is
    ''' read into typed properties only when needed.
    ''' </summary>
    Public Property parent As JObject
    Public Property feedback As JObject
    Public Property reply As JObject

    ''' <summary>
    ''' The type setter fills only parent_post; the other parent properties keep whatever
    ''' deserialization gave them.
    ''' </summary>
    Public Property parent_post As parent_post
    Public Property parent_comment As parent_comment
    Public Property parent_photo As parent_photo
    Public Property parent_video As parent_video
    Public Property parent_topic As topic

End Class
End Namespace
#End Region 'https://vk.com/dev/objects/wall_wallcomment
