' Turns one long-poll update, a JSON array, into typed fields. Element 0 gives the event type, and
' the type decides how the remaining elements are laid out. Peer ids are split into user and chat
' ids through ApiHelper. Parsing also has side effects: incoming new or edited messages are
' reported to MetricaManager, and friend online or offline events update UserManager. Fields that
' a given event does not carry keep their default values.
Imports Newtonsoft.Json.Linq
Imports MicroVK.Api.Ex

Namespace ApiTypes
Public Class ServerUpdate
    ''' <summary>
    ''' Unknown codes are still stored, because an enum accepts any Integer, and they fall to Case
    ''' Else.
    ''' </summary>
    Public type As Api.Enums.LongPollEvent
    Public flags As Api.Messages.MessageFlags
    Public message_id As Integer
    Public chat_id As Integer
    Public user_id As Integer
    Public text As String
    Public platform_id As Integer
    Public peer_id As Integer
    Public count As Integer
    Public timestamp As Integer
    Public random_id As Integer
    Public attachments As List(Of Api.Types.LPAttachment)
    Public fwd As JToken
    Public fwd_count As Integer
    Public source_act As Api.Enums.ChatActions

    Public Sub New(_raw As JToken)
        type = CInt(_raw(0))
        Select Case type
            Case Api.Enums.LongPollEvent.ResetMessageFlags
                ' Reading elements straight into Integer fields relies on the JToken conversion
                ' operators, so non-numeric elements fail to convert.
                message_id = _raw(1)
                flags = CInt(_raw(2))
                ' The peer element is optional for flag resets, so user_id and chat_id stay 0 when
                ' it is absent.
                If _raw.Count > 3 Then
                    peer_id = _raw(3)
                    user_id = ApiHelper.PeerIdToUserId(peer_id)
                    chat_id = ApiHelper.PeerIdToChatId(peer_id)
                End If
                Exit Select
            Case Api.Enums.LongPollEvent.NewMessage, Api.Enums.LongPollEvent.EditMessage
                message_id = _raw(1)
                flags = CInt(_raw(2))

                peer_id = _raw(3)
                user_id = ApiHelper.PeerIdToUserId(peer_id)
                chat_id = ApiHelper.PeerIdToChatId(peer_id)

                timestamp = _raw(4)
                ' Entities are decoded first and then <br> becomes a newline, so "a&amp;b<br>c"
                ' turns into "a&b", a newline, and "c".
                text = System.Net.WebUtility.HtmlDecode(_raw(5).ToString()).Replace("<br>", vbNewLine)

                ' Element 6 is the extra object (title, from, source_act …). The action comes by the
                ' API's name, e.g. chat_title_update, which names a member with or without its
                ' "chat_"; an unknown name leaves source_act at 0.
                If _raw.Count > 6 Then
                    Dim act = _raw(6)("source_act")?.ToString()
                    If Not [Enum].TryParse(act, source_act) Then [Enum].TryParse(act?.Replace("chat_", ""), source_act)
                End If

                ' Element 7, sent when mode has 2, is the attachments object.
                If _raw.Count > 7 Then
                    attachments = New List(Of Api.Types.LPAttachment)()
                    fwd = _raw(7)("fwd")

                    ' Each "attachN_type" property is paired with its "attachN" value; for
                    ' example, attach1_type with attach1. The Like pattern also matches
                    ' multi-digit keys such as attach10_type.
                    For Each field As JProperty In _raw(7).Children()
                        Dim attachId As String = field.Name
                        If attachId Like "attach*_type" Then
                            Dim name = attachId.Replace("attach", "").Replace("_type", "")
                            attachments.Add(New Api.Types.LPAttachment(field.Value.ToString(), _raw(7)("attach" + name).ToString()))
                        ElseIf attachId.StartsWith("fwd_count", StringComparison.Ordinal) Then
                            fwd_count = _raw(7)("fwd_count").ToInt
                        End If
                    Next
                End If

                ' Element 8, random_id, is sent only when mode has 128.
                If _raw.Count > 8 Then
                    random_id = _raw(8)
                End If
                ' Only messages without the Outbox flag are reported, which covers edits as well
                ' as new messages because the two share this case. A positive chat_id selects the
                ' chat event.
                If Not flags.HasFlag(Api.Messages.MessageFlags.Outbox) Then
                    If chat_id > 0 Then
                        MetricaManager.ReportEvent("message_chat_receive")
                    Else
                        MetricaManager.ReportEvent("message_receive")
                    End If
                End If
                Exit Select
            Case Api.Enums.LongPollEvent.ReadingAllIncomingMessages, Api.Enums.LongPollEvent.ReadAllOutgoingMessages
                peer_id = _raw(1)
                user_id = ApiHelper.PeerIdToUserId(peer_id)
                chat_id = ApiHelper.PeerIdToChatId(peer_id)
                message_id = _raw(2)
                Exit Select
            Case Api.Enums.LongPollEvent.FriendOnline, Api.Enums.LongPollEvent.FriendOffline
                ' The raw id is negated, so -123 becomes 123.
                user_id = CInt(_raw(1)) * -1
                platform_id = _raw(2)
                If type = Api.Enums.LongPollEvent.FriendOnline Then
                    UserManager.UpdateOnline(user_id, True)
                ElseIf type = Api.Enums.LongPollEvent.FriendOffline Then
                    UserManager.UpdateOnline(user_id, False)
                End If
                Exit Select
            ' Cases in VB never fall through, so this case needs no Exit Select.
            Case Api.Enums.LongPollEvent.UserTypesTextInDialog, Api.Enums.LongPollEvent.UserTypesTextInChat
                ' Typing events read user and chat ids directly, without peer conversion; only
                ' typing in a chat carries a chat id (in a dialog the next element is flags).
                user_id = _raw(1)
                If type = Api.Enums.LongPollEvent.UserTypesTextInChat Then chat_id = _raw(2)
            ' Return here and Exit Select elsewhere both end the constructor, because nothing
            ' follows the Select.
            Case Api.Enums.LongPollEvent.UnreadCountChanged
                count = _raw(1)
                Return
            ' For every other event, only type is filled in.
            Case Else
                Return
        End Select
    End Sub


End Class
End Namespace
