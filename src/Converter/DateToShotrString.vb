' One-way binding converter that formats a date value as short text for display.
Imports System.Windows.Data

Namespace Converter
Class DateToShotrString
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        ' The value's string form goes to OtherApi.DataToString, and its result is returned
        ' unchanged.
        Return OtherApi.DataToString(value.ToString())
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
End Namespace
