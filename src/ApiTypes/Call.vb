' Holds one call's two participant ids, its state and its time.
Namespace ApiTypes
    Public Class [call]
        Property initiator_id As Integer
        Property receiver_id As Integer
        Property state As call_state
        Property time As Integer
    End Class
End Namespace
