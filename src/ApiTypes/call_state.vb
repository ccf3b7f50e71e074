Namespace ApiTypes
    ''' <summary>
    ''' How a call ended, by the names VK sends.
    ''' </summary>
    Public Enum call_state
        canceled_by_initiator
        canceled_by_receiver
        reached
    End Enum
End Namespace
