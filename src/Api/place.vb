Namespace Api
    ''' <summary>
    ''' A place a geo tag points at.
    ''' </summary>
    Public Class place
        Public Property id As Integer
        Public Property title As String
        Public Property latitude As Double
        Public Property longitude As Double
        Public Property country As String
        Public Property city As String
    End Class

    ''' <summary>
    ''' What kind of peer a conversation is with.
    ''' </summary>
    Public Enum peer_type
        user
        chat
        group
        email
    End Enum

    ''' <summary>
    ''' The user's state in a chat: in it, kicked out or left.
    ''' </summary>
    Public Enum conversation_user_state
        [in]
        kicked
        left
    End Enum
End Namespace
