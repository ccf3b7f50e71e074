' Prepares API results for display and works out message and peer state. It fills author names and
' photos on comments and wall posts, and it picks preview URLs from each attachment's layout size.
' It marks messages read from conversation counters, converts between user or chat ids and peer
' ids, and prepares batches of messages. Throughout, a positive id is a user and a negative id is
' a community, which is looked up by its absolute value. ProcessingMessages is the main path: it
' caches users and groups, gathers nested attachments and forwards, fetches unknown authors, then
' passes wall replies to ProcessingComments and wall posts to ProcessingWallPosts.
#Region " Imports "

Imports System.Runtime.CompilerServices

Imports MicroVK.Api.Enums
Imports MicroVK.ApiTypes
Imports MicroVK.Managers

#End Region

Namespace Api.Ex

    ''' <summary>
    ''' Every member is Shared and works on the objects it is given, changing their fields in place
    ''' rather than returning copies.
    ''' </summary>
    Public Class ApiHelper

#Region "Wall"

        ''' <summary>
        ''' Fills author and reply-target display fields on each comment. Duplicate ids in profiles
        ''' or groups make ToDictionary throw ArgumentException before any comment is touched.
        ''' </summary>
        Public Shared Sub ProcessingComments(comments As IEnumerable(Of comment), Optional profiles As IEnumerable(Of user) = Nothing,
                                             Optional groups As group() = Nothing)
            ' With the ?. operator a Nothing list gives a Nothing dictionary instead of an empty
            ' one.
            Dim usersDict As Dictionary(Of Integer, user) = profiles?.ToDictionary(Function(profile) profile.id)
            Dim groupsDict As Dictionary(Of Integer, group) = groups?.ToDictionary(Function(group) group.id)

            For Each comment In comments
                ' Only ids above zero are treated as users. Zero and negative ids go to the groups
                ' table under their absolute value, so -15 is looked up as group 15.
                If comment.from_id > 0 Then
                    comment.from_name = usersDict.GetSafeValue(comment.from_id)?.full_name
                    comment.from_first_name = usersDict.GetSafeValue(comment.from_id)?.first_name
                    comment.from_photo = usersDict.GetSafeValue(comment.from_id)?.photo_50
                Else
                    ' A group has no first name, so its Name fills both the full and the first
                    ' name fields.
                    comment.from_name = groupsDict.GetSafeValue(Math.Abs(comment.from_id))?.Name
                    comment.from_first_name = groupsDict.GetSafeValue(Math.Abs(comment.from_id))?.Name
                    comment.from_photo = groupsDict.GetSafeValue(Math.Abs(comment.from_id))?.photo_50
                End If

                ' The reply target is looked up by its own sign, among users or groups.
                comment.reply_to_user_name = If(comment.reply_to_user > 0, usersDict?.GetSafeValue(comment.reply_to_user)?.full_name, groupsDict?.GetSafeValue(Math.Abs(comment.reply_to_user))?.Name)
                comment.reply_to_user_first_name = If(comment.reply_to_user > 0, usersDict?.GetSafeValue(comment.reply_to_user)?.first_name, groupsDict?.GetSafeValue(Math.Abs(comment.reply_to_user))?.Name)
            Next
        End Sub

#End Region

#Region "Attachments"

        ''' <summary>
        ''' For each attachment, sets its layout size and then chooses the preview URL that suits
        ''' that size.
        ''' </summary>
        Public Shared Sub ProcessingAttachments(attachments As SetDockAttachments)
            For Each attachment In attachments.attachments
                ' Each attachment starts without a preview, so a type with none does not keep the one before.
                Dim optimized_preview As String = ""
                ' Must run first, because the photo, video and doc branches below read Width and
                ' Height.
                UpdateAttachmentWidth(attachment)

                If attachment.type = AttachmentsTypes.photo Then
                    ' The photo size is capped at a height of 600 when the top attachment list has
                    ' exactly one item, and at 100 otherwise. A Nothing TopAttachment makes the
                    ' test Nothing, which VB's If treats as false, so the cap is 100.
                    optimized_preview = PhotoEx.GetUrlFromSize(
                        attachment.photo, (New System.Windows.Size(attachment.Width, attachment.Height)) _
                            .LimitHeight(If(attachments.TopAttachment?.Count = 1, 600, 100), True))
                ElseIf attachment.type = AttachmentsTypes.video Then
                    ' UpdateAttachmentWidth sets video width to 400, so in practice the 640 branch
                    ' runs and falls back to photo_320 when photo_640 is empty. A width over 640
                    ' would leave the preview empty.
                    If (attachment.Width <= 130) Then
                        optimized_preview = attachment.video.photo_130
                    ElseIf (attachment.Width <= 320) Then
                        optimized_preview = attachment.video.photo_320
                    ElseIf (attachment.Width <= 640) Then
                        optimized_preview = If(attachment.video.photo_640.IsNullOrEmpty(), attachment.video.photo_320,
                                               attachment.video.photo_640)
                    End If
                ElseIf attachment.type = AttachmentsTypes.doc Then
                    ' Docs are 400 wide after UpdateAttachmentWidth, so photo_130 is chosen. A
                    ' Nothing or empty URL is stored as an empty string.
                    optimized_preview = If(attachment.Width <= 100,
                                           If(attachment.doc.photo_100.IsNullOrEmpty(), "", attachment.doc.photo_100),
                                           If(attachment.doc.photo_130.IsNullOrEmpty(), "", attachment.doc.photo_130))
                ElseIf attachment.type = AttachmentsTypes.sticker Then
                    optimized_preview = attachment.sticker.photo_128
                ElseIf attachment.type = AttachmentsTypes.gift Then
                    optimized_preview = attachment.gift.thumb_256
                End If

                attachment.optimized_preview = optimized_preview
            Next
        End Sub

#End Region

#Region "News"

        ''' <summary>
        ''' Two passes: the first builds the user and group tables, and the second fills source and
        ''' friend fields. The tables start empty rather than Nothing, so the lookups always have a
        ''' dictionary, even when no profiles or groups are passed.
        ''' </summary>
        Public Shared Sub ProcessingWallPosts(wall_posts As List(Of wall_post), Optional profiles As user() = Nothing, Optional groups As group() = Nothing)
            Dim usersDict As New Dictionary(Of Integer, user)
            Dim groupsDict As New Dictionary(Of Integer, group)

            If profiles IsNot Nothing Then usersDict = profiles.ToDictionary(Function(user) user.id)
            If groups IsNot Nothing Then groupsDict = groups.ToDictionary(Function(group) group.id)

            For Each post_item In wall_posts
                If post_item.from IsNot Nothing Then
                    If post_item.from.type = FromTypes.profile Then
                        ' Assigning through the indexer replaces any entry with the same id
                        ' instead of throwing. A post's embedded author therefore overrides the
                        ' entry from profiles.
                        usersDict(post_item.from.id) = New user With {
                            .id = post_item.from.id,
                            .first_name = post_item.from.first_name,
                            .last_name = post_item.from.last_name,
                            .photo = post_item.from.photo_50,
                            .photo_50 = post_item.from.photo_50
                        }
                    Else
                        ' Group entries are keyed by the absolute id, matching the lookups in the
                        ' second pass.
                        groupsDict(Math.Abs(post_item.from.id)) = New group With {
                            .id = Math.Abs(post_item.from.id),
                            .name = post_item.from.name,
                            .photo_50 = post_item.from.photo_50
                        }
                    End If
                End If
            Next

            ' Runs only after every post's author is in the tables, so a post or repost can be
            ' named from an author found on another post.
            For Each item In wall_posts
                ' Unlike ProcessingComments, zero counts as a user id here.
                If item.source_id >= 0 Then
                    item.source_name = usersDict.GetSafeValue(item.source_id)?.full_name
                    item.source_photo = usersDict.GetSafeValue(item.source_id)?.photo_50
                Else
                    item.source_name = groupsDict.GetSafeValue(Math.Abs(item.source_id))?.Name
                    item.source_photo = groupsDict.GetSafeValue(Math.Abs(item.source_id))?.photo_50
                End If

                ' Only one level of reposts is visited: a copy's own copy_history is not walked.
                If item.copy_history?.Length > 0 Then

                    For Each CopyItem In item.copy_history
                        CopyItem.IsCopyHistory = True

                        If CopyItem.source_id >= 0 Then
                            CopyItem.source_name = usersDict.GetSafeValue(CopyItem.source_id)?.full_name
                            CopyItem.source_photo = usersDict.GetSafeValue(CopyItem.source_id)?.photo_50
                        Else
                            CopyItem.source_name = groupsDict.GetSafeValue(Math.Abs(CopyItem.source_id))?.Name
                            CopyItem.source_photo = groupsDict.GetSafeValue(Math.Abs(CopyItem.source_id))?.photo_50
                        End If
                    Next

                End If

                ' Friend entries are looked up among users only, by user_id.
                If item.friends?.items?.Any Then
                    For Each [friend] In item.friends?.items
                        [friend].photo = usersDict.GetSafeValue([friend].user_id)?.photo_50
                        [friend].full_name = usersDict.GetSafeValue([friend].user_id)?.full_name
                    Next
                End If
            Next
        End Sub

#End Region

#Region "Messages"

        ''' <summary>
        ''' A message counts as read when the conversation's read pointer for its direction has
        ''' reached its id. For example, in_read 105 makes incoming message 100 read and incoming
        ''' message 106 unread. A Nothing conversation leaves read_state unchanged.
        ''' </summary>
        Private Shared Sub ProcessingReadState(item As message, conversation As conversation)
            If conversation IsNot Nothing Then
                If item.out Then
                    item.read_state = conversation.out_read >= item.id
                Else
                    item.read_state = conversation.in_read >= item.id
                End If
            End If
        End Sub

#Region "PeerId"

        ''' <summary>
        ''' Получение id пользователя или беседы.
        ''' </summary>
        ''' <param name="user_id">Id пользователя.</param>
        ''' <param name="chat_id">Id беседы.</param>
        ''' <returns>Id пользователя или беседы.</returns>
        Public Shared Function GetPeerId(user_id As Integer, chat_id As Integer) As Integer
            ' A chat's peer id is its chat id offset by 2000000000, so chat 5 becomes 2000000005,
            ' while chat_id 0 returns user_id unchanged. A chat id above 147483647 overflows
            ' Integer and throws OverflowException under VB's default overflow checking.
            Return If(chat_id = 0, user_id, 2000000000 + chat_id)
        End Function

        ''' <summary>
        ''' Получение PeerId пользователя.
        ''' </summary>
        ''' <param name="user_id">Id пользователя.</param>
        ''' <returns>PeerId пользователя.</returns>
        Public Shared Function GetPeerIdFromUserId(user_id As Integer) As Integer
            Return GetPeerId(user_id, 0)
        End Function

        ''' <summary>
        ''' Получение PeerId беседы.
        ''' </summary>
        ''' <param name="chat_id">Id беседы.</param>
        ''' <returns>PeerId беседы.</returns>
        Public Shared Function GetPeerIdFromChatId(chat_id As Integer) As Integer
            Return GetPeerId(0, chat_id)
        End Function

        ''' <summary>
        ''' Builds the "user_id=…" or "chat_id=…" text for a user or chat pair by way of its peer
        ''' id.
        ''' </summary>
        Public Shared Function GetFragment(user_id As Integer, chat_id As Integer) As String
            Return PeerIdToFragment(GetPeerId(user_id, chat_id))
        End Function

        Public Shared Function PeerIdToFragment(peer_id As Integer) As String
            ' A peer counts as a chat when its decimal text has 10 digits and starts with "20",
            ' which covers 2000000000 to 2099999999. So 2000000005 gives "chat_id=5", and -123 or
            ' 2100000000 give "user_id=" with the value as is.
            If (peer_id.ToString.Length = 10 AndAlso peer_id.ToString.StartsWith("20", StringComparison.Ordinal)) Then
                Return "chat_id=" & CStr(peer_id - 2000000000)
            Else
                Return "user_id=" & CStr(peer_id)
            End If
        End Function

        ''' <summary>
        ''' Formats the fragment and reads the named parameter back, so the user/chat split always
        ''' matches PeerIdToFragment's rule.
        ''' </summary>
        Public Shared Function PeerIdToUserId(peer_id As Integer) As Integer
            Return GetIntParameter(PeerIdToFragment(peer_id), "user_id")
        End Function

        Public Shared Function PeerIdToChatId(peer_id As Integer) As Integer
            Return GetIntParameter(PeerIdToFragment(peer_id), "chat_id")
        End Function

#End Region

        Public Shared Sub MarkAllMessagesAsRead(userId As Integer, chatId As Integer, client As ApiClients.VKClient)
            ' Both ids zero give a peer id of 0, and the method then does nothing.
            Dim peerId As Integer = GetPeerId(userId, chatId)

            If peerId = 0 Then Return

            Dim dialog As MessagesManager.MicroVKDialog = client.Managers.MessagesManager.GetDialogForPeerId(peerId)
            If (dialog IsNot Nothing) AndAlso (dialog.items IsNot Nothing) Then
                ' The local counters, the tab's and the dialog list's, are zeroed even when no
                ' request is sent below.
                dialog.unread = 0
                client.Messages.ResetUnread(peerId)

                Dim tempUnread As Integer = 0
                ' Walks back from the last item while messages are incoming and unread, and stops
                ' at the first read or outgoing one. Items [read, unread in id 11, unread in id
                ' 12] leave tempUnread at 11, the first message of the trailing unread run.
                For i As Integer = dialog.items.Count - 1 To 0 Step -1
                    Dim cmsg = dialog.items(i)
                    If (Not cmsg.read_state) AndAlso (Not cmsg.out) Then
                        tempUnread = cmsg.id
                    Else
                        Exit For
                    End If
                Next

                ' No request is sent when there is no unread run, or when its first id equals the
                ' one kept in client.TempUnreadId. A repeat call for the same run therefore sends
                ' nothing.
                If (tempUnread > 0) AndAlso (Not tempUnread = client.TempUnreadId) Then
                    client.TempUnreadId = tempUnread
                    client.Messages.MarkAsRead(GetPeerId(userId, chatId), tempUnread.ToString)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Photos take their real size, and a zero width or height marks them isOld. Stickers,
        ''' gifts, videos, docs and wall posts get fixed layout sizes, and other types keep their
        ''' current values.
        ''' </summary>
        Friend Shared Sub UpdateAttachmentWidth(attachment As attachment)

            If attachment.type = AttachmentsTypes.photo Then
                attachment.Width = attachment.photo.width
                attachment.Height = attachment.photo.height

                If (attachment.Width = 0) OrElse (attachment.Height = 0) Then
                    attachment.isOld = True
                End If
            ElseIf attachment.type = AttachmentsTypes.sticker Then
                attachment.Width = 130
                attachment.Height = 130
            ElseIf attachment.type = AttachmentsTypes.gift Then
                attachment.Width = 258
                attachment.Height = 258
            ElseIf attachment.type = AttachmentsTypes.video Then
                attachment.Width = 400
                attachment.Height = 300
            ElseIf attachment.type = AttachmentsTypes.doc Then
                attachment.Width = 400
                attachment.Height = 50
            ElseIf attachment.type = AttachmentsTypes.wall Then
                attachment.Width = 400
                attachment.Height = 50
            End If
        End Sub

        ''' <summary>
        ''' Copies the verified flag only for non-chat peers already in UserManager, then sets each
        ''' last message's read state. A Nothing list is ignored.
        ''' </summary>
        Public Shared Sub ProcessingDialogs(dialogs As List(Of conversation_with_message))
            If dialogs IsNot Nothing Then
                For Each dialog In dialogs
                    If dialog.conversation.peer.type <> peer_type.chat AndAlso UserManager.Contains(dialog.conversation.peer.id) Then
                        dialog.verified = UserManager.GetUser(dialog.conversation.peer.id).verified
                    End If

                    ProcessingReadState(dialog.last_message, dialog.conversation)
                Next
            End If
        End Sub

        Public Shared Async Function ProcessingMessages(result As vk_list, client As ApiClients.VKClient) As Task
            If result IsNot Nothing Then
                ' Cached first, so the Contains checks below already see this response's users and
                ' groups.
                UserManager.AddUsersAndGroups(result)

                Dim attachments As New List(Of attachment), forwardedMessages As New List(Of message)

                For Each item In result.items
                    ' Attachments and forwards are added to the two shared lists passed in, so
                    ' nested content ends up in one flat set.
                    If item.attachments IsNot Nothing Then item.attachments.ForEach(Sub(attachment) AttachmentsDescendants(attachment, attachments))
                    If item.fwd_messages IsNot Nothing Then item.fwd_messages.ForEach(Sub(message) FwdMessagesDescendants(message, forwardedMessages))

                    ProcessingReadState(item, result.conversation)
                Next

                If forwardedMessages.Any OrElse attachments.Any Then
                    ' Attachments carried by forwarded messages are added too, so their wall posts
                    ' and replies are handled below. Nothing entries are skipped.
                    forwardedMessages.ForEach(Sub(message)
                                               If message Is Nothing Then Return
                                               message.attachments?.ForEach(Sub(attachment) AttachmentsDescendants(attachment, attachments))
                                           End Sub)

                    ' Keeps only forwards whose author is neither cached nor listed in this
                    ' response. If(…, False) turns a missing profiles or groups list into "not
                    ' found".
                    forwardedMessages = forwardedMessages.Where(
                        Function(message) If(message.from_id > 0,
                                   Not UserManager.Contains(message.from_id) AndAlso Not If(result.profiles?.Any(Function(user) user.id = message.from_id), False),
                                   Not UserManager.Contains(message.from_id) AndAlso Not If(result.groups?.Any(Function(group) group.id = Math.Abs(message.from_id)), False))).ToList

                    Dim commentFromId As String = ""
                    Dim wallReplies As List(Of comment)

                    If forwardedMessages.Any Then
                        commentFromId = String.Join(",", forwardedMessages.Select(Function(message) message.from_id.ToString))
                    End If

                    ' The same unknown-author filter is applied to wall-reply attachments, and the
                    ' replies themselves are taken from them.
                    wallReplies = attachments.Where(
                        Function(attachment)
                            If attachment.wall_reply Is Nothing Then Return False

                            Return If(attachment.wall_reply.from_id > 0,
                                                          Not UserManager.Contains(attachment.wall_reply.from_id) AndAlso Not If(result.profiles?.Any(Function(user) user.id = attachment.wall_reply.from_id), False),
                                                          Not UserManager.Contains(attachment.wall_reply.from_id) AndAlso Not If(result.groups?.Any(Function(group) group.id = Math.Abs(attachment.wall_reply.from_id)), False))
                        End Function) _
                        .Select(Function(attachment) attachment.wall_reply).ToList
                    If wallReplies.Any Then
                        ' A community (negative id) is no user, so only user authors go to users.get.
                        If commentFromId.Any() AndAlso wallReplies.Any(Function(comment) comment.from_id > 0) Then commentFromId &= ","
                        commentFromId &= String.Join(",", wallReplies.Where(Function(comment) comment.from_id > 0).Select(Function(comment) comment.from_id))

                        ' Every unresolved reply is marked compact, including those by
                        ' communities.
                        wallReplies.ForEach(Sub(comment) comment.isCompact = True)
                    End If

                    If commentFromId.Any() Then
                        ' The ids go as one comma-separated string, for example "12,34,56", with
                        ' photo_50 requested.
                        Dim users = Await client.Users.Get(commentFromId, "photo_50")
                        If users IsNot Nothing Then
                            UserManager.AddRange(users)

                            If wallReplies IsNot Nothing AndAlso wallReplies.Any Then
                                ' Only the wall replies by users get names filled here. The
                                ' forwarded messages' authors only go into the cache.
                                ProcessingComments(wallReplies.Where(Function(comment) comment.from_id > 0), users)
                            End If
                        End If
                    End If
                End If

                ' Wall posts come from all gathered attachments, including those inside forwards,
                ' and are processed whether or not a fetch happened. With no profiles or groups
                ' passed, names come only from each post's embedded author.
                Dim wall_posts = attachments.Where(Function(attachment) attachment.wall IsNot Nothing).Select(Function(attachment) attachment.wall) _
                                                .ToList
                If wall_posts.Any() Then
                    For Each post In wall_posts
                        post.IsMessage = True
                    Next

                    ProcessingWallPosts(wall_posts)
                End If
            End If
        End Function

#End Region

    End Class

End Namespace
