' Converter that shows an element only when a Boolean value matches the expected Boolean given as
' ConverterParameter.
Imports System.Windows.Data

Namespace Converter
Class SmallMessageVisiblityOut
    Implements IValueConverter


    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        ' CBool parses parameter text, so value False with parameter "False" gives Visible.
        If CBool(value) = CBool(parameter) Then Return Windows.Visibility.Visible
        ' Hidden keeps the layout space.
        Return Windows.Visibility.Hidden
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
End Namespace
