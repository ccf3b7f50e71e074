' Copies all bound values, in binding order, into a new List(Of Object) and returns it. The
' parameter and culture are not used.
Imports System.Globalization
Imports System.Windows.Data
Namespace Converter
Class MultiParameterConvert
    Implements IMultiValueConverter
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Dim res As New List(Of Object)
        res.AddRange(values)
        Return res
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
