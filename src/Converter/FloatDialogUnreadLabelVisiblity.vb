' Binding converter that shows an unread-count label only when the count is positive.
Imports System.Windows.Data

Namespace Converter
Class FloatDialogUnreadLabelVisiblity
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        ' An empty string is treated as zero, so the label collapses.
        If value.ToString = "" Then value = "0"
        Dim unreadCount As Integer
        ' CType parses numeric text, so "3" becomes 3 and gives Visible.
        unreadCount = CType(value, Integer)
        ' Collapsed rather than Hidden, so a zero count frees the label's layout space.
        If unreadCount > 0 Then Return Windows.Visibility.Visible Else Return Windows.Visibility.Collapsed
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
End Namespace
