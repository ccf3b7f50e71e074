' One-way WPF converter that turns a Unix timestamp in seconds into a local date-time string in
' the current culture's general format. The string "no" gives no value.
Imports System.Globalization

Namespace Converter

Class DateConvert
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If value?.ToString = "no" Then Return Nothing
        ' The DateTime of this offset has an unspecified kind, which ToLocalTime treats as UTC.
        ' For example, 0 becomes midnight on 1970-01-01 UTC, shifted to local time.
        Dim localDateTime As DateTime = DateTimeOffset.FromUnixTimeSeconds(CInt(value)).DateTime.ToLocalTime()
        Return localDateTime.ToString()
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function

End Class

End Namespace
