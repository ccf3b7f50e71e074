' One-way WPF converter that turns a Unix timestamp in seconds into a short local label: the time
' for moments from today, otherwise the date. The string "no" gives no value.
Imports System.Globalization

Namespace Converter

Class DateSmallConvert
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If value?.ToString = "no" Then Return Nothing
        Dim localDateTime As DateTime = DateTimeOffset.FromUnixTimeSeconds(CInt(value)).DateTime.ToLocalTime()
        ' Both sides are local dates. A timestamp at 23:59 yesterday, local time, shows its date,
        ' while one at 00:01 today shows its long time.
        If localDateTime.Date = Now.Date Then
            Return localDateTime.ToLongTimeString()
        Else
            Return localDateTime.ToShortDateString()
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function

End Class

End Namespace
