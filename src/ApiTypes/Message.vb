' Models a chat message that views bind to. Text, edit time, importance, read state, forwarded
' messages and sending status raise change notifications through the inherited OnPropertyChanged;
' the other fields are plain auto-properties. Assigning id also pushes the highest seen id into
' the current client's long-poll parser, so every message created or filled advances that shared
' counter. ApplyServerUpdate fills a message from a long-poll event, and Key groups messages by
' conversation.
Imports FirstFloor.ModernUI.Presentation
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.Api.Ex.Longpoll
Imports MicroVK.Api.Ex.LongPoolEvents
Imports MicroVK.Api.Ex.LongPool.Updates
Imports MicroVK.Api
Imports MicroVK.Api.Enums
Imports MicroVK.Api.Messages

Namespace ApiTypes

    Public Class message
        Inherits SetDockAttachments


        ''' <summary>
        ''' Defaults IsSuccessfulSending to True, so a message counts as sent until something clears
        ''' it.
        ''' </summary>
        Public Sub New()
            _isSuccessfulSending = True
        End Sub

        Private _isSuccessfulSending As Boolean

        Private _readState As Boolean
        Private _isError As Boolean
        Private _isSend As Boolean


        ''' <summary>
        ''' Идентификатор сообщения
        ''' </summary>
        ''' <returns></returns>
        Public Property id As Integer
            Get
                Return _id
            End Get
            Set(value As Integer)
                ' Only ever raises the shared MaxMsgId: with MaxMsgId 120, setting 150 moves it to
                ' 150, while setting 100 leaves it at 120. ApiClient.CurrentClient and its parser
                ' must exist before any id is assigned.
                If ApiClient.CurrentClient.LongPollServerParser.MaxMsgId < value Then ApiClient.CurrentClient.LongPollServerParser.MaxMsgId = value
                _id = value
            End Set
        End Property

        Property conversation_message_id As Integer
        Property peer_id As Integer
        Property from_id As Integer

        Property text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                OnPropertyChanged("text")
            End Set
        End Property

        Property update_time As Integer
            Get
                Return _update_time
            End Get
            Set(value As Integer)
                _update_time = value
                OnPropertyChanged("update_time")
            End Set
        End Property

        Property random_id As Integer
        Property important As Boolean
            Get
                Return _important
            End Get
            Set(value As Boolean)
                _important = value
                OnPropertyChanged("important")
            End Set
        End Property
        Property payload As String
        Property ref As String
        Property ref_source As String
        Property geo As geo
        Property keyboard As keyboard_vk
        Property out As Boolean

        Public Property isAudioLoading As Boolean

        ''' <summary>
        ''' The inverse of out; changing out does not notify listeners of not_out.
        ''' </summary>
        ReadOnly Property not_out As Boolean
            Get
                Return Not out
            End Get
        End Property

        Property read_state As Boolean
            Get
                Return _readState
            End Get
            Set(value As Boolean)
                _readState = value
                OnPropertyChanged("read_state")
            End Set
        End Property


        Property chat_id As Integer
        Property chat_active As Integer()
        Property title As String
        Property fwd_messages As List(Of fwd_message)
            Get
                Return _fwd_messages
            End Get
            Set(value As List(Of fwd_message))
                _fwd_messages = value
                OnPropertyChanged("fwd_messages")
            End Set
        End Property


        Property emoji As Boolean
        Property IsSend As Boolean
            Get
                Return _isSend
            End Get
            Set(value As Boolean)
                _isSend = value
                OnPropertyChanged("IsSend")
            End Set
        End Property

        Property [date] As String
        Property action As message_action
        ''' <summary>
        ''' Lifted comparison: True when action exists with type none, False for any other type, and
        ''' Nothing when action is Nothing.
        ''' </summary>
        ReadOnly Property IsEnabledItem As Boolean?
            Get
                Return action?.type = ChatActions.none
            End Get
        End Property


        Property IsSuccessfulSending As Boolean
            Get
                Return _isSuccessfulSending
            End Get
            Set(value As Boolean)
                _isSuccessfulSending = value
                OnPropertyChanged("IsSuccessfulSending")
            End Set
        End Property

        Property IsError As Boolean
            Get
                Return _isError
            End Get
            Set(value As Boolean)
                _isError = value
                OnPropertyChanged("IsError")
            End Set
        End Property

        Property Tag As String

        Private _key As String
        Public ReadOnly Property Key As String
            Get
                ' Computed once and cached, so later changes to chat_id or peer_id leave the key
                ' unchanged. Group chats get a "c" prefix: chat_id 5 gives "c5", otherwise peer_id
                ' 2000 gives "2000", which keeps chat and peer keys apart.
                If _key.IsNullOrEmpty Then
                    _key = If(chat_id > 0, "c" & chat_id, peer_id.ToString)
                End If
                Return _key
            End Get
        End Property

        Private _id As Integer
        Private _important As Boolean
        ''' <summary>
        ''' A plain field, so setting it raises no notification for isShowFullName.
        ''' </summary>
        Public ShowFullName As Boolean

        Private _text As String
        Private _update_time As Integer
        Private _fwd_messages As List(Of fwd_message)
        Public Property photo_50 As String

        Public ReadOnly Property isShowFullName As Boolean
            Get
                ' Group chats always show the full name; other conversations depend on
                ' ShowFullName.
                Return chat_id > 0 OrElse ShowFullName
            End Get
        End Property

        ''' <summary>
        ''' Setting id here also advances MaxMsgId, just as for deserialized messages.
        ''' </summary>
        Public Sub ApplyServerUpdate(longPoolEvent As LongPoolEvent)
            With longPoolEvent
                Me.id = .message_id
                Me.text = .text
                Me.peer_id = .peer_id

                Me.date = .timestamp.ToString
                ' Forced to True for every message built from an event.
                Me.emoji = True
                ' A set Outbox flag marks the message as outgoing; read_state is the inverse of
                ' the Unread flag, so an event without Unread yields a read message.
                Me.out = .flags.HasFlag(MessageFlags.Outbox)
                Me.read_state = Not .flags.HasFlag(MessageFlags.Unread)
            End With
        End Sub

    End Class


End Namespace
