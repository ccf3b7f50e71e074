Imports System.Collections.ObjectModel
Imports System.Net
Imports System.Text
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Imports Newtonsoft.Json.Linq

Namespace Api
Public Class Messages
    Inherits VkClientBase

    ''' <summary>
    ''' The message flags of the long-poll events; a message carries their sum.
    ''' </summary>
    <Flags>
    Public Enum MessageFlags
        Unread = 1
        Outbox = 2
        Important = 8
    End Enum

    ''' <summary>
    ''' The names of the platforms VK reports for a user online, indexed by platform id.
    ''' </summary>
    Public ReadOnly DeviceNames As String() = {"", "мобильная версия", "iPhone", "iPad", "Android", "Windows Phone", "Windows", "полная версия сайта"}

    ''' <summary>
    ''' The loaded conversations by peer id, and the same conversations in list order for display.
    ''' </summary>
    Public ReadOnly ConversationWithMessages As New Dictionary(Of Integer, conversation_with_message)
    Public ReadOnly ConversationWithMessagesList As New ObservableCollection(Of conversation_with_message)

    ''' <summary>
    ''' messages.send. params is a ready "name=value&amp;…" fragment naming the peer (peer_id=…);
    ''' user_ids sends the same message to several users; audio_msg_file, a recording, goes with it
    ''' as a voice message. The reply is the new message id, or one result per user; Nothing when the
    ''' recording could not be uploaded.
    ''' </summary>
    Public Async Function Send(params As String, message As String, attachment As String, forward_messages As String,
                               user_ids As String, audio_msg_file As String) As Task(Of JToken)
        If Not audio_msg_file.IsNullOrEmpty() Then
            Dim voice = Await UploadAudioMessage(audio_msg_file)
            If voice Is Nothing Then Return Nothing
            attachment = If(attachment.IsNullOrEmpty(), voice, attachment & "," & voice)
        End If
        Return Await MicroVkApi.GetResponse(Of JToken)("messages.send",
            {{"", params}, {"message", NetHelper.UrlEncode(message)}, {"attachment", attachment},
             {"forward_messages", forward_messages}, {"user_ids", user_ids}}, False, 0)
    End Function

    ''' <summary>
    ''' Uploads a recording as a voice message (docs.getMessagesUploadServer with type
    ''' audio_message, the upload, then docs.save) and gives its attachment, "doc{owner}_{id}", or
    ''' Nothing when a step fails.
    ''' </summary>
    Private Async Function UploadAudioMessage(file As String) As Task(Of String)
        Dim server = Await Client.Docs.GetUploadServer("audio_message")
        If server Is Nothing Then Return Nothing
        Dim uploaded As ResponseUploadServer
        Try
            Using web As New WebClient()
                uploaded = Await MyJsonConvert.DeserializeObjectAsync(Of ResponseUploadServer)(Encoding.UTF8.GetString(Await web.UploadFileTaskAsync(server.upload_url, file)))
            End Using
        Catch ex As Exception
            NetworkManager.AddError(ex)
            Return Nothing
        End Try
        If uploaded Is Nothing OrElse uploaded.file.IsNullOrEmpty() Then Return Nothing
        Dim saved = (Await Client.Docs.Save(uploaded.file))?.FirstOrDefault()
        Return If(saved Is Nothing, Nothing, "doc" & saved.owner_id & "_" & saved.id)
    End Function

    ''' <summary>
    ''' Marks the dialog read up to start_message_id.
    ''' </summary>
    Public Async Function MarkAsRead(peer_id As Integer, start_message_id As String) As Task(Of Integer)
        Return Await MicroVkApi.GetResponse(Of Integer)("messages.markAsRead", {{"peer_id", peer_id.ToString}, {"start_message_id", start_message_id}}, False, 0)
    End Function

    ''' <summary>
    ''' Loads a page of conversations with their last messages, puts their people into the cache
    ''' and adds them to ConversationWithMessages and ConversationWithMessagesList.
    ''' </summary>
    Public Async Function GetConversations(offset As String, count As String, isUnread As Boolean) As Task(Of ExVKList(Of conversation_with_message))
        Dim result = Await MicroVkApi.GetResponse(Of ExVKList(Of conversation_with_message))("messages.getConversations",
            {{"offset", offset}, {"count", count}, {"filter", If(isUnread, "unread", "")}, {"extended", "1"}, {"fields", "photo_50,sex,online,verified"}}, False, 0)
        If result?.items Is Nothing Then Return result
        UserManager.AddRange(result.profiles)
        UserManager.AddRange(result.groups)
        For Each item In result.items
            If item.conversation.peer.type <> peer_type.chat Then item.user = UserManager.GetUser(item.conversation.peer_id)
        Next
        ApiHelper.ProcessingDialogs(result.items)
        For Each item In result.items
            Dim peerId = item.conversation.peer_id
            If ConversationWithMessages.ContainsKey(peerId) Then ConversationWithMessagesList.Remove(ConversationWithMessages(peerId))
            ConversationWithMessages(peerId) = item
            ConversationWithMessagesList.Add(item)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The conversations of the peers (ids joined by commas) as entries of the dialog list, with
    ''' no last message yet; their people go into the cache.
    ''' </summary>
    Public Async Function GetConversationsById(peer_ids As String) As Task(Of List(Of conversation_with_message))
        Dim result = Await MicroVkApi.GetResponse(Of ExVKList(Of conversation))("messages.getConversationsById",
            {{"peer_ids", peer_ids}, {"extended", "1"}, {"fields", "photo_50,sex,online,verified"}}, False, 0)
        If result?.items Is Nothing Then Return Nothing
        UserManager.AddRange(result.profiles)
        UserManager.AddRange(result.groups)
        Return result.items.Select(Function(c) New conversation_with_message With {
            .conversation = c, .user = If(c.peer.type = peer_type.chat, Nothing, UserManager.GetUser(c.peer_id))}).ToList()
    End Function

    ''' <summary>Clears the unread badge of the peer's conversation in the dialog list.</summary>
    Public Sub ResetUnread(peer_id As Integer)
        Dim conversation As conversation_with_message = Nothing
        If ConversationWithMessages.TryGetValue(peer_id, conversation) Then conversation.conversation.unread_count = 0
    End Sub

    ''' <summary>
    ''' A page of a dialog's history, newest first, with its people put into the cache and the
    ''' read state of each message worked out.
    ''' </summary>
    Public Async Function GetHistory(peer_id As Integer, Optional offset As Integer = 0, Optional count As Integer = 50,
                                     Optional start_message_id As String = "") As Task(Of vk_list)
        Dim result = Await MicroVkApi.GetResponse(Of vk_list)("messages.getHistory",
            {{"peer_id", peer_id.ToString}, {"offset", offset.ToEmptyStringIfZero()}, {"count", count.ToEmptyStringIfZero()},
             {"start_message_id", start_message_id}, {"extended", "1"}, {"fields", "photo_50,sex,online"}}, False, 0)
        Await ApiHelper.ProcessingMessages(result, Client)
        Return result
    End Function

    ''' <summary>The messages (ids joined by commas) whole, with their people put into the cache.</summary>
    Public Async Function GetById(message_ids As String) As Task(Of vk_list)
        Dim result = Await MicroVkApi.GetResponse(Of vk_list)("messages.getById",
            {{"message_ids", message_ids}, {"extended", "1"}, {"fields", "photo_50,sex,online"}}, False, 0)
        Await ApiHelper.ProcessingMessages(result, Client)
        Return result
    End Function

    ''' <summary>Deletes the messages (ids joined by commas); for_all also deletes them for the other side.</summary>
    Public Async Function Delete(message_ids As String, Optional delete_for_all As Boolean = False) As Task(Of JToken)
        Return Await MicroVkApi.GetResponse(Of JToken)("messages.delete", {{"message_ids", message_ids}, {"delete_for_all", delete_for_all.ToVKInt()}}, False, 0)
    End Function

    ''' <summary>Marks the messages (ids joined by commas) important, or not; the reply lists the ids changed.</summary>
    Public Async Function MarkAsImportant(message_ids As String, important As Boolean) As Task(Of Integer())
        Return Await MicroVkApi.GetResponse(Of Integer())("messages.markAsImportant", {{"message_ids", message_ids}, {"important", If(important, "1", "0")}}, False, 0)
    End Function

    Public Async Function GetLongPollServer() As Task(Of LongPollServer)
        Return Await MicroVkApi.GetResponse(Of LongPollServer)("messages.getLongPollServer", {{"lp_version", MicroVKConst.LpVersion.ToString}}, False, 0)
    End Function

    Public Async Function GetLastActivity(user_id As Integer) As Task(Of lastActivity)
        Return Await MicroVkApi.GetResponse(Of lastActivity)("messages.getLastActivity", {{"user_id", user_id.ToString}}, False, 0)
    End Function
End Class
End Namespace
