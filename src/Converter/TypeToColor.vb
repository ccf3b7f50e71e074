Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media
Namespace Converter
Class TypeToColor
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The "other" type returns a brush of a fixed dark colour. Other types read the setting named
        ' "NColor" plus the number, for example NColor3. Its alpha is dropped so the brush is
        ' opaque.
        Dim v As Integer = value
        If v = Api.Ex.VkNotificationType.other Then
            Return New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FF2A3345"), Color))
        Else
            Dim c = CType(ColorConverter.ConvertFromString(My.Settings.PropertyValues("NColor" & v).PropertyValue.ToString), Color)
            Return New SolidColorBrush(Color.FromArgb(255, c.R, c.G, c.B))
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
