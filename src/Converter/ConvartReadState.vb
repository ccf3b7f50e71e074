' Binding converter that turns a message into an overlay colour string that marks unread messages.
Imports MicroVK.ApiTypes
Imports System.Windows.Data

Namespace Converter
Public Class ConvartReadState
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then Return Nothing
        ' Read messages get fully transparent ARGB "#00000000", unread ones a translucent black
        ' "#55000000"; a value that is not a message fails the CType cast.
        Return If(CType(value, message).read_state = True, "#00000000", "#55000000")
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function

End Class
End Namespace
