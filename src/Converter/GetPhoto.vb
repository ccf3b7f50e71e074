' Passes a photo and a number taken from the converter parameter to PhotoEx.UpdatePhotoFromSide
' and returns its result. A Nothing photo returns Nothing.
Imports System.Globalization
Imports System.Windows.Data
Imports MicroVK.ApiTypes
Namespace Converter
Class GetPhoto
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' DirectCast requires the value to be a photo or Nothing; any other type throws
        ' InvalidCastException.
        Dim ph = DirectCast(value, photo)
        If ph Is Nothing Then
            Return Nothing
        End If
        Return PhotoEx.UpdatePhotoFromSide(ph, MyExtension.ToInt(parameter))
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
