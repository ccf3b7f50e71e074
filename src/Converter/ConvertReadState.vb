Imports System.Globalization
Imports System.Windows.Data
Imports MicroVK.ApiTypes
Namespace Converter
Public Class ConvertReadState
    Implements IValueConverter

    ''' <summary>
    ''' The value is a message's read_state. Unread messages get a translucent black tint: alpha 0x55
    ''' is 85 of 255, about 33%. Read ones get fully transparent black. Colours are returned as
    ''' strings for the binding to convert.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            Return Nothing
        End If
        If Not CBool(value) Then
            Return "#55000000"
        End If
        Return "#00000000"
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
