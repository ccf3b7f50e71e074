' Builds the typing-indicator text from three bound values: the dots string, the dialog and the
' TextBlock. When the dots reach "....." and a dialog is present, it ends the dialog's typing
' activity, clears the TextBlock's Tag and shows only the dots. Otherwise it shows the typing
' user's name, the is-typing text and the current dots.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Converter
Class HideTypingTextBlock
    Implements IMultiValueConverter
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        ' A Nothing first value yields an empty string without touching the dialog or the
        ' TextBlock.
        If (values(0) Is Nothing) Then
            Return ""
        End If
        Dim typingText As String = values(0).ToString()
        Dim textBlock = TryCast(values(2), TextBlock)
        Dim dialog = TryCast(values(1), Managers.MessagesManager.MicroVKDialog)
        If (typingText = "....." AndAlso Not values(1) Is Nothing) Then
            dialog?.SetActivity(False)

            textBlock.Tag = ""
            Return "....."
        Else
            Return dialog?.TypingUserName & " " & My.Resources.is_typing & typingText
        End If
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
