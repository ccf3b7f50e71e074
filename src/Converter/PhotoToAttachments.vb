' Wraps a list of photos as photo-type attachments, in the same order, inside a new
' SetDockAttachments object. An empty list gives an empty attachments list.
Imports System.Globalization
Imports System.Windows.Data
Imports MicroVK.ApiTypes

Namespace Converter
Class PhotoToAttachments
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The value is assigned implicitly, so it must be a List(Of photo) or a type convertible
        ' to it.
        Dim photos As List(Of photo) = value
        Dim attachments As New List(Of attachment)
        For Each item In photos
            attachments.Add(New attachment With {.type = Api.Enums.AttachmentsTypes.photo, .photo = item})
        Next
        Return New SetDockAttachments With {.attachments = attachments}
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
