' Holds one attachment as a plain pair of strings, a kind and a reference, which the constructor
' stores unchanged.
Namespace Api.Types

    Public Class LPAttachment

        Public type As String

        ''' <summary>
        ''' <paramref name="type"/><paramref
        '''         name="owner_id"/>_<paramref
        '''         name="media_id"/>
        ''' </summary>
        Public attach As String

        Sub New(type As String, attach As String)
            Me.type = type
            Me.attach = attach
        End Sub

    End Class

End Namespace
