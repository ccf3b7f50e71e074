' Converter that builds the one-line-style preview shown for a message in the dialog list.
Imports System.Globalization
Imports System.Windows.Data
Imports MicroVK.Api.Enums
Imports MicroVK.ApiTypes

Namespace Converter
Class GetMessageBodyForDialogListConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Dim message As message = TryCast(value, message)
        Dim body As String = ""
        If Not message Is Nothing Then
            If message.text?.Length > 0 Then
                body = message.text
                ' CrLf is replaced before Lf, otherwise a lone carriage return would remain.
                body = body.Replace(vbCrLf, " ").Replace(vbLf, " ")
            End If
            ' Later labels are prepended, so with text "hi", 2 forwards and 3 attachments the
            ' result reads "[attachments (3)]", "[Messages (2)]", "hi" on separate lines.
            If message.fwd_messages?.Count > 0 Then body = $"[{[My].Resources.Resources.Messages} ({message.fwd_messages.Count})]" & vbCrLf & body
            If (message.attachments?.Count > 0) Then
                ' A single attachment is named by OtherApi.AttachmentToString; several show only a
                ' count.
                If message.attachments.Count = 1 Then
                    body = $"[{OtherApi.AttachmentToString(message.attachments(0))}]" & vbCrLf & body
                Else
                    body = $"[{[My].Resources.Resources.attachments} ({message.attachments.Count})]" & vbCrLf & body
                End If
            End If
        Else
            ' Non-message values show the unknown label.
            body = $"[{My.Resources.Resources.unknown}]" & vbCrLf & body
        End If
        ' Trim drops the trailing line break left when the text is empty.
        Return body.Trim
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
End Namespace
