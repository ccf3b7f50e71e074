' Binding converter that maps a numeric notification type code to a localized resource string.
Imports System.Windows.Data
Imports System.Globalization
Imports MicroVK.My.Resources

Namespace Converter
Class NotyficationTypeToString
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' CInt accepts numbers or numeric text; Nothing becomes 0.
        Select Case CInt(value)
            Case 3
                Return NotifycationConvert3
            Case 4
                Return NotifycationConvert4
            Case 41
                Return SendSuccessfully
            Case 8
                Return NotifycationConvert8
            Case 9
                Return NotifycationConvert9
            Case 61
                Return NotifycationConvert61
            Case 62
                Return NotifycationConvert62
        End Select
        ' Codes outside the listed seven, including 0, fall through to the unknown label.
        Return unknown
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
End Namespace
