Imports MicroVK.types
Module VKExtension
    ''' <summary>
    ''' Walks the forwarded-message tree depth-first with an explicit stack, appending the root and
    ''' every nested message to result without clearing it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Sub FwdMessagesDescendants(root As message, ByRef result As List(Of message))
        Dim stack As New Stack(Of message)({root})
        While stack.Any
            Dim current = stack.Pop
            result.Add(current)
            ' A Nothing message is still added; ?. only skips expanding it.
            If current?.fwd_messages IsNot Nothing Then
                ' Pushed in order, so the last child is visited first.
                For Each child In current.fwd_messages
                    stack.Push(child)
                Next
            End If
        End While
    End Sub
    <System.Runtime.CompilerServices.Extension()>
    Sub AttachmentsDescendants(root As attachment, ByRef result As List(Of attachment))
        Dim stack As New Stack(Of attachment)({root})
        While stack.Any
            Dim current = stack.Pop
            result.Add(current)
            ' Only attachments nested inside a wall item are expanded.
            If current?.wall?.attachments IsNot Nothing Then
                For Each child In current.wall.attachments
                    stack.Push(child)
                Next
            End If
        End While
    End Sub
End Module
