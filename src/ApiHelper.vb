' Fills in display data on objects returned by the API: author names and photos on comments, wall
' posts and forwarded messages, preview uris and box sizes on attachments, plus peer-id helpers
' for dialogs. ProcessingMessages is the entry point for a message list. It gathers nested
' attachments and forwarded messages, fetches authors not yet known, caches them in UserManager,
' and passes wall replies to ProcessingComments and wall posts to ProcessingWallPosts.
' ProcessingAttacments relies on UpdateAttachmentWidth to set each attachment's size before it
' picks a preview. Every member is Shared and changes the passed objects in place; the only state
' kept between calls is the last unread id marked read.
Imports System.Collections.ObjectModel
Imports System.Windows
Public Class ApiHelper

#Region "Date"


#End Region

#Region "Event"


#End Region

#Region "Methods"
    ''' <summary>
    ''' Id of the last message sent to MarkAsRead by MarkAllMessagesAsRead. It is shared by every
    ''' dialog, so a repeat call with the same trailing unread message sends no second request; a
    ''' new message or another dialog changes it.
    ''' </summary>
    Private Shared _tempUnreadId As Integer
#Region "Process and Get Objects"


    ''' <summary>
    ''' Resolves each comment's author and reply target to a name and photo from the optional users
    ''' and communities. User ids are used as keys as they are, community ids by absolute value.
    ''' ToDictionary throws if either array holds a duplicate id, and an id that is not found leaves
    ''' the fields Nothing.
    ''' </summary>
    Public Shared Sub ProcessingComments(comments As IEnumerable(Of types.comment),
                                         Optional profiles As IEnumerable(Of types.user) = Nothing,
                                         Optional groups As types.group() = Nothing)

        Dim usersDic = profiles?.ToDictionary(Function(profile) profile.id)
        Dim groupsDic = groups?.ToDictionary(Function(group) group.id)

        For Each comment In comments
            ' A positive id is a user; otherwise the group is looked up by absolute value.
            If comment.from_id > 0 Then
                ' All three fields read the same key, so a missing user leaves all three Nothing.
                comment.from_name = usersDic.GetSafeValue(comment.from_id)?.full_name
                comment.from_first_name = usersDic.GetSafeValue(comment.from_id)?.first_name
                comment.from_photo = usersDic.GetSafeValue(comment.from_id)?.photo_50
            Else
                ' For a community author, the full name and the first name both take the community
                ' name; for example, from_id -42 reads group 42.
                comment.from_name = groupsDic.GetSafeValue(Math.Abs(comment.from_id))?.name
                comment.from_first_name = groupsDic.GetSafeValue(Math.Abs(comment.from_id))?.name
                comment.from_photo = groupsDic.GetSafeValue(Math.Abs(comment.from_id))?.photo_50
            End If
            ' reply_to_user is looked up by its own sign.
            comment.reply_to_user_name = If(comment.reply_to_user > 0, usersDic?.GetSafeValue(comment.reply_to_user)?.full_name, groupsDic?.GetSafeValue(Math.Abs(comment.reply_to_user))?.name)
            ' A reply_to_user of 0 is not positive, so it is looked up among communities under key
            ' 0.
            comment.reply_to_user_first_name = If(comment.reply_to_user > 0, usersDic?.GetSafeValue(comment.reply_to_user)?.first_name, groupsDic?.GetSafeValue(Math.Abs(comment.reply_to_user))?.name)
        Next
    End Sub

    ''' <summary>
    ''' Chooses a preview uri that fits each attachment and stores it in optimized_preview. The
    ''' choice depends on the box size that UpdateAttachmentWidth sets first.
    ''' </summary>
    Public Shared Sub ProcessingAttacments(attachments As types.SetDockAttachments)
        For Each attach In attachments.attachments
            ' Each attachment starts without a uri, so a type no branch handles does not keep the previous one.
            Dim imageUri = ""
            UpdateAttachmentWidth(attach)
            If attach.type = Api.Enums.AttachmentsTypes.photo Then
                ' The photo box is capped at 600 high when TopAttachment holds exactly one item,
                ' otherwise at 100. When TopAttachment is Nothing the comparison is Nothing, which
                ' If treats as false, so the cap is 100.
                imageUri = attach.photo.UpdatePhotoFromSize(New Size(attach.Width, attach.Height).LimitHeight(If(attachments.TopAttachment?.Count = 1, 600, 100), True))

            ElseIf attach.type = Api.Enums.AttachmentsTypes.video Then
                ' UpdateAttachmentWidth always gives a video a width of 400, so the 640 branch
                ' runs: it takes photo_640, or photo_320 when photo_640 is missing. A width over
                ' 640 would leave the uri empty.
                If attach.Width <= 130 Then
                    imageUri = attach.video.photo_130
                ElseIf attach.Width <= 320 Then
                    imageUri = attach.video.photo_320
                ElseIf attach.Width <= 640 Then
                    imageUri = If(attach.video.photo_640 Is Nothing, attach.video.photo_320, attach.video.photo_640)
                End If

            ElseIf attach.type = Api.Enums.AttachmentsTypes.doc Then
                ' A doc's width is set to 400, so photo_130 is used; a missing preview becomes an
                ' empty string rather than Nothing.
                If attach.Width <= 100 Then
                    imageUri = If(attach.doc.photo_100 Is Nothing, "", attach.doc.photo_100)
                Else
                    imageUri = If(attach.doc.photo_130 Is Nothing, "", attach.doc.photo_130)
                End If
            End If
            attach.optimized_preview = imageUri
        Next

    End Sub

    ''' <summary>
    ''' Resolves source names and photos for wall posts, their reposted copies and their friends
    ''' lists. The optional arrays seed the lookups, then each post's own from block adds or
    ''' replaces an entry, so a later post by the same author id overwrites an earlier one.
    ''' </summary>
    Public Shared Sub ProcessingWallPosts(wall_posts As List(Of types.wall_post),
                                          Optional p As types.user() = Nothing, Optional g As types.group() = Nothing)
        Dim profiles = New Dictionary(Of Integer, types.user)
        Dim groups = New Dictionary(Of Integer, types.group)

        If p IsNot Nothing Then
            profiles = p.ToDictionary(Function(user) user.id)
        End If
        If g IsNot Nothing Then
            groups = g.ToDictionary(Function(group) group.id)
        End If


        For Each wall_post In wall_posts
            If wall_post.from IsNot Nothing Then
                If wall_post.from.type = Api.Enums.FromTypes.profile Then
                    profiles(wall_post.from.id) = New types.user With {
                            .id = wall_post.from.id,
                            .first_name = wall_post.from.first_name,
                            .last_name = wall_post.from.last_name,
                            .photo = wall_post.from.photo_50,
                            .photo_50 = wall_post.from.photo_50
                    }
                Else
                    ' Community ids are stored by absolute value to match the Math.Abs lookups
                    ' below.
                    groups(Math.Abs(wall_post.from.id)) = New types.group With {
                        .id = Math.Abs(wall_post.from.id),
                        .name = wall_post.from.name,
                        .photo_50 = wall_post.from.photo_50
                    }
                End If
            End If
        Next

        ' This second pass runs only after every from block has been added, so a post can take its
        ' source from an author that appears in a later post.
        For Each wall_post In wall_posts
            ' A source_id of 0 counts as a user; negative ids are communities, so -15 reads group
            ' 15.
            If wall_post.source_id >= 0 Then
                wall_post.source_name = profiles.GetSafeValue(wall_post.source_id)?.full_name
                wall_post.source_photo = profiles.GetSafeValue(wall_post.source_id)?.photo_50
            Else
                wall_post.source_name = groups.GetSafeValue(Math.Abs(wall_post.source_id))?.name
                wall_post.source_photo = groups.GetSafeValue(Math.Abs(wall_post.source_id))?.photo_50
            End If
            If wall_post.copy_history?.Length > 0 Then
                For Each post In wall_post.copy_history
                    ' Copies are flagged and resolved with the same dictionaries, so a reposted
                    ' author is found only if it was passed in or appears in some post's from
                    ' block.
                    post.IsCopyHistory = True
                    If post.source_id >= 0 Then
                        post.source_name = profiles.GetSafeValue(post.source_id)?.full_name
                        post.source_photo = profiles.GetSafeValue(post.source_id)?.photo_50
                    Else
                        post.source_name = groups.GetSafeValue(Math.Abs(post.source_id))?.name
                        post.source_photo = groups.GetSafeValue(Math.Abs(post.source_id))?.photo_50
                    End If
                Next
            End If
            ' Comparing Any with True makes a Nothing friends or items count as false.
            If wall_post.friends?.items?.Any = True Then
                For Each user In wall_post.friends?.items
                    ' Friends are looked up only among users, by user_id.
                    user.photo = profiles.GetSafeValue(user.user_id)?.photo_50
                    user.full_name = profiles.GetSafeValue(user.user_id)?.full_name
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' A chat gets an offset peer id, so chat 5 becomes 2000000005; with chat_id 0 the user id is
    ''' returned unchanged.
    ''' </summary>
    Public Shared Function GetPeerId(user_id As Integer, chat_id As Integer) As Integer
        Return If(chat_id = 0, user_id, 2000000000 + chat_id)
    End Function

    Public Shared Function GetFragment(user_id As Integer, chat_id As Integer) As String
        Dim Peer_Id = GetPeerId(user_id, chat_id)
        Return PeerIdToFragment(Peer_Id)
    End Function

    ''' <summary>
    ''' Reverses GetPeerId by the shape of the number: any ten-digit id that begins with 2 is read
    ''' as a chat. So 2000000005 gives chat_id=5, and 12345 gives user_id=12345.
    ''' </summary>
    Public Shared Function PeerIdToFragment(peer_id As Integer) As String
        If peer_id.ToString.Length = 10 AndAlso peer_id.ToString.StartsWith("2", StringComparison.Ordinal) Then
            Return "chat_id=" & CType(peer_id - 2000000000, String)
        Else
            Return "user_id=" & CType(peer_id, String)
        End If
    End Function

    ''' <summary>
    ''' Marks a dialog as read both locally and on the server. The dialog key is the user id as
    ''' text, or c followed by the chat id, such as c7.
    ''' </summary>
    Public Shared Sub MarkAllMessagesAsRead(userId As Integer, chatId As Integer)
        Dim vk_dialog_id = If(chatId = 0, userId.ToString, "c" & CType(chatId, String))
        If vk_dialog_id Is Nothing Then Exit Sub
        Dim dialog = Managers.MessagesManager.MessagesManager.GetDialogForKey(vk_dialog_id)

        If dialog IsNot Nothing Then
            If dialog.items IsNot Nothing Then
                ' The local unread counter is set to zero even when no request is sent below.
                dialog.unread = 0
                Dim lastUnreadId = 0

                ' Walks back from the last item over the trailing run of incoming unread messages
                ' and stops at the first read or outgoing one. lastUnreadId therefore ends as the
                ' id of the earliest item in that run: items read, unread 10, unread 11 give 10.
                For i = dialog.items.Count - 1 To 0 Step -1
                    If dialog.items(i).read_state = False AndAlso dialog.items(i).out = False Then
                        lastUnreadId = dialog.items(i).id
                    Else
                        Exit For
                    End If
                Next

                ' A dialog with no incoming unread tail leaves 0, and nothing is sent.
                If lastUnreadId > 0 Then
                    If lastUnreadId <> _tempUnreadId Then
                        _tempUnreadId = lastUnreadId
                        Api.Messages.MarkAsRead(GetPeerId(userId, chatId), "", lastUnreadId.ToString)
                    End If
                End If
            End If
        End If
    End Sub


    Public Shared Sub MarkAsReadById(peerId As Integer, messageId As Integer)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Sets an attachment's display box before a preview is chosen. A photo keeps its own size and
    ''' is flagged isOld when either side is 0. Stickers, gifts, videos, docs and wall posts get
    ''' fixed sizes, and other types keep whatever size they had.
    ''' </summary>
    Friend Shared Sub UpdateAttachmentWidth(attachment As types.attachment)
        If attachment.type = Api.Enums.AttachmentsTypes.photo Then
            attachment.Width = attachment.photo.width
            attachment.Height = attachment.photo.height
            If attachment.Width = 0 OrElse attachment.Height = 0 Then
                attachment.isOld = True
            End If
        ElseIf attachment.type = Api.Enums.AttachmentsTypes.sticker Then
            attachment.Width = 130
            attachment.Height = 130
        ElseIf attachment.type = Api.Enums.AttachmentsTypes.gift Then
            attachment.Width = 258
            attachment.Height = 258
        ElseIf attachment.type = Api.Enums.AttachmentsTypes.video Then
            attachment.Width = 400
            attachment.Height = 300
        ElseIf attachment.type = Api.Enums.AttachmentsTypes.doc Then
            attachment.Width = 400
            attachment.Height = 50
        ElseIf attachment.type = Api.Enums.AttachmentsTypes.wall Then
            attachment.Width = 400
            attachment.Height = 50
        End If

    End Sub

    Public Shared Async Function ProcessingMessages(result As types.vk_list) As Task
        If result Is Nothing Then Exit Function

        Dim AttachmentsDescendants = New List(Of types.attachment)
        Dim MessagesDescendants = New List(Of types.message)

        'Получаем вложения самого сообщения
        For Each message In result.items
            If message.attachments IsNot Nothing Then
                ' VKExtension.AttachmentsDescendants collects each attachment's descendants into
                ' the shared list, so the list covers every message in the result.
                message.attachments.ForEach(Sub(attachment) VKExtension.AttachmentsDescendants(attachment, AttachmentsDescendants))
            End If

            'И сообщений пересылаемых
            If message.fwd_messages IsNot Nothing Then
                message.fwd_messages.ForEach(Sub(fwd_message) VKExtension.FwdMessagesDescendants(fwd_message, MessagesDescendants))
            End If
        Next

        ' Authors are fetched for forwarded messages and for wall replies among the attachments.
        If MessagesDescendants.Any OrElse AttachmentsDescendants.Any Then
            'Получаем все вложения пересланных сообщений
            MessagesDescendants.ForEach(Sub(message)
                                            ' Attachments of forwarded messages go into the same
                                            ' list, so wall replies and wall posts inside forwards
                                            ' are handled too.
                                            If message IsNot Nothing Then
                                                message.attachments?.ForEach(Sub(attachment) VKExtension.AttachmentsDescendants(attachment, AttachmentsDescendants))
                                            End If
                                        End Sub)

            'Получаем все ID нужных нам пользователей
            MessagesDescendants = MessagesDescendants.Where(
                Function(message)
                    ' A forwarded message is kept only if its author is neither cached in
                    ' UserManager nor present in the response's profiles or groups. A profiles or
                    ' groups list that is Nothing counts as not present.
                    If message.user_id > 0 Then
                        Return If(UserManager.Contains(message.user_id), False, Not If(result.profiles?.Any(Function(user) user.id = message.user_id), False))
                    Else
                        Return If(UserManager.Contains(message.user_id), False, Not If(result.groups?.Any(Function(group) group.id = Math.Abs(message.user_id)), False))
                    End If
                End Function).ToList

            Dim userIdNeeded = ""
            If MessagesDescendants.Any Then
                ' The ids are joined into a comma list such as 12,34 for Api.Users.Get.
                userIdNeeded = String.Join(",", MessagesDescendants.Select(Function(message) message.user_id.ToString))
            End If

            ' Wall replies go through the same check on from_id. Attachments without a reply are
            ' dropped, and the reply objects themselves are kept.
            Dim CommentsToProcessing = AttachmentsDescendants.Where(
                Function(attachment)
                    If attachment.wall_reply IsNot Nothing Then
                        If attachment.wall_reply.from_id > 0 Then
                            Return If(UserManager.Contains(attachment.wall_reply.from_id), False, Not If(result.profiles?.Any(Function(user) user.id = attachment.wall_reply.from_id), False))
                        Else
                            Return If(UserManager.Contains(attachment.wall_reply.from_id), False, Not If(result.groups?.Any(Function(group) group.id = Math.Abs(attachment.wall_reply.from_id)), False))
                        End If
                    Else
                        Return False
                    End If
                End Function).Select(Function(attachment) attachment.wall_reply).ToList

            If CommentsToProcessing.Any Then
                ' A community (negative id) is no user, so only user authors go to users.get.
                If userIdNeeded.Any AndAlso CommentsToProcessing.Any(Function(comment) comment.from_id > 0) Then userIdNeeded += ","
                ' A comma joins the two parts only when both are non-empty: 12 plus authors 7 and
                ' -3 gives 12,7.
                userIdNeeded += String.Join(",", CommentsToProcessing.Where(Function(comment) comment.from_id > 0).Select(Function(comment) comment.from_id))
                ' Every collected reply is marked compact, including replies by communities.
                CommentsToProcessing.ForEach(Sub(comment) comment.isCompact = True)
            End If

            ' Any on a string is true for any non-empty text; with no ids, the request and its
            ' await are skipped.
            If userIdNeeded.Any Then
                Dim gotUsers As ObservableCollection(Of types.user) = Await Api.Users.Get(userIdNeeded, "photo_50")
                If gotUsers IsNot Nothing Then
                    ' Fetched users are added to UserManager, so later calls skip them in the
                    ' checks above.
                    UserManager.AddRange(gotUsers)
                    If CommentsToProcessing IsNot Nothing AndAlso CommentsToProcessing.Any Then
                        ' Only the comments by users get names from the fetched users. Forwarded
                        ' messages rely on UserManager holding them.
                        ProcessingComments(CommentsToProcessing.Where(Function(comment) comment.from_id > 0), gotUsers)
                    End If
                End If
            End If
        End If

        ' Wall posts are resolved only from their own from blocks, because no users or groups are
        ' passed. This step runs even when no authors were fetched.
        Dim WallsToProcessing = AttachmentsDescendants.Where(Function(attachment) attachment.wall IsNot Nothing).Select(Function(attachment) attachment.wall).ToList
        If WallsToProcessing.Any Then ProcessingWallPosts(WallsToProcessing)

    End Function
End Class
