' Gives an opacity for a notification type: 1.0 for Nothing or the "other" type. Otherwise it
' returns the alpha of the colour stored in the setting "NColor" plus the type number, scaled to 0
' through 1. An alpha of 128 gives 128 / 255, about 0.502.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media
Namespace Converter
Class TypeToTransparent
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Nothing converts to 0 here, so the explicit Nothing check below is what routes it to
        ' 1.0.
        Dim v As Integer = value
        If value Is Nothing OrElse v = Api.Ex.VkNotificationType.other Then
            Return 1.0
        Else
            Dim c = CType(ColorConverter.ConvertFromString(My.Settings.PropertyValues("NColor" & v).PropertyValue.ToString), Color)
            Return c.A / 255.0
        End If

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
