' Chooses a resource from the main window for a like indicator: "Accent" when the value converts
' to True, otherwise "LinkButtonText". FindResource throws when a key cannot be found.
Imports System.Globalization
Imports System.Windows.Data
Namespace Converter
Class LikeColorConvert
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return If(CBool(value), MyWindow1.FindResource("Accent"), MyWindow1.FindResource("LinkButtonText"))
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function

End Class
End Namespace
