' Holds the long-poll server connection data and the batches of updates the server returns.
' Assigning `updates` on `LongPoolServerUpdates` parses every element into a `ServerUpdate` and
' stores the results in `infos`. Each `ServerUpdate` reads the event array by its first element, a
' type code. Codes 4, 8 and 9 also cause side effects while the object is being constructed: type
' 4 reports metric events, and types 8 and 9 update user online status.
Imports System.Net
Imports MicroVK.Api
Imports MicroVK.Api.Messages
Imports Newtonsoft.Json.Linq

Namespace types
Class LongPollServer
    Property key As String
    Property server As String
    Property ts As String
End Class
Class LongPoolServerUpdates
    Property ts As String
    Property failed As Integer
    Property pts As String

    Property updates As JToken
        Get
            Return _updates1
        End Get
        Set(ByVal value As JToken)
            ' `infos` is rebuilt on every assignment and stays `Nothing` until `updates` is first
            ' set. The value must not be `Nothing`, because it is enumerated.
            infos = New List(Of ServerUpdate)
            For Each jv In value
                infos.Add(New ServerUpdate(jv))
            Next
            _updates1 = value
        End Set
    End Property
    Public infos As List(Of ServerUpdate)
    Private _updates1 As JToken

End Class
Class ServerUpdate
    Public type As Integer
    Public flags As MessageFlags
    Public message_id As Integer
    Public chat_id As Integer
    Public user_id As Integer
    Public raw As JToken
    Public text As String
    Public platform_id As Integer
    Public peer_id As Integer
    Public count As Integer
    ''' <summary>
    ''' Element 0 of the array is the type code. The meaning of later indices depends on that code.
    ''' Codes not listed here set only `raw` and `type`.
    ''' </summary>
    Sub New(jToken As JToken)
        Debug.Print(jToken.ToString)
        raw = jToken
        type = raw(0)
        Select Case type
            Case 3
                message_id = raw(1)
                flags = CType(CInt(raw(2)), MessageFlags)
                ' The peer id is optional. When it is present, it is split into separate user and
                ' chat ids.
                If raw.Count > 3 Then
                    peer_id = CInt(raw(3))
                    user_id = ApiHelper.PeerIdToFragment(peer_id).GetIntParametr("user_id")
                    chat_id = ApiHelper.PeerIdToFragment(peer_id).GetIntParametr("chat_id")
                End If
            Case 4
                message_id = raw(1)
                flags = CType(CInt(raw(2)), MessageFlags)
                ' When flag `N4` is set, the chat id is the text of element 3 without its first
                ' character. For example, 2000000012 becomes "000000012", which converts to 12.
                If flags.HasFlag(MessageFlags.N4) Then
                    chat_id = CInt(Mid(raw(3).ToString, 2))
                Else
                    chat_id = 0
                End If
                ' Without a chat, element 3 is the user id. In a chat, the sender comes from
                ' element 7's "from" entry, or defaults to the current user when that element is
                ' absent.
                If chat_id = 0 Then
                    user_id = CInt(raw(3))
                Else
                    If raw.Count > 7 Then
                        user_id = CInt(raw(7)("from"))
                    Else
                        user_id = OtherApi.MyUser.id
                    End If
                End If

                ' The text is HTML-decoded, and `<br>` tags become line breaks.
                If raw.Count > 6 Then text = WebUtility.HtmlDecode(raw(6).ToString).Replace("<br>", vbCrLf)
                ' Metric events are reported only for incoming messages, meaning those without the
                ' `Outbox` flag.
                If Not flags.HasFlag(MessageFlags.Outbox) Then
                    If chat_id > 0 Then
                        MetricaManager.ReportEvent("message_chat_receive")
                    Else
                        MetricaManager.ReportEvent("message_receive")
                    End If
                End If
            Case 6, 7
                peer_id = raw(1)
                user_id = ApiHelper.PeerIdToFragment(peer_id).GetIntParametr("user_id")
                chat_id = ApiHelper.PeerIdToFragment(peer_id).GetIntParametr("chat_id")
                ' For types 6 and 7, the message id sits at index 2, not index 1 as in types 3 and
                ' 4.
                message_id = raw(2)
            Case 8, 9
                ' The id arrives negated, so it is flipped back. For example, -42 becomes user 42.
                ' Type 8 marks the user online and type 9 marks them offline.
                user_id = CInt(raw(1)) * -1
                platform_id = raw(2)
                If type = 8 Then
                    UserManager.UpdateOnline(user_id, True)
                ElseIf type = 9 Then
                    UserManager.UpdateOnline(user_id, False)
                End If
            Case 80
                count = raw(1)
            Case 5
            Case 61, 62
                user_id = CInt(raw(1))

                chat_id = CInt(raw(2))

        End Select
    End Sub
End Class
End Namespace
