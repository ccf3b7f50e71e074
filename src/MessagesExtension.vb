''' <summary>
''' Appends a message and all its nested forwarded messages to the caller's list, depth-first, using
''' an explicit stack.
''' </summary>
Module MessagesExtension
    Public Sub FwdMessagesDescendants(root As types.message, ByRef result As List(Of types.message))
        Dim stack As New System.Collections.Generic.Stack(Of types.message)({root})
        Dim current As types.message
        While stack.Any()
            current = stack.Pop()
            result.Add(current)
            If current?.fwd_messages IsNot Nothing Then
                For Each fwdMessage As types.message In current.fwd_messages
                    ' Siblings come out of the stack in reverse list order.
                    stack.Push(fwdMessage)
                Next
            End If
        End While
    End Sub
End Module
