' Shows an element only when the bound Boolean matches the Boolean value of the converter
' parameter. For example, value True with parameter "True" gives Visible, and value False with the
' same parameter gives Hidden. Hidden keeps the element's layout space, unlike Collapsed.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows
Namespace Converter
Class SmallMessageVisibilityOut
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If CBool(value) = CBool(parameter) Then
            Return Visibility.Visible
        Else
            Return Visibility.Hidden
        End If

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
