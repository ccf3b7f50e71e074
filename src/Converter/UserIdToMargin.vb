' Ignores the bound value and returns a margin based on the main window's current page. The user
' info page gets a small left offset, and other pages get a large negative left offset. The bottom
' margin is -20 either way.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Namespace Converter
Class UserIdToMargin : Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The asterisks let the page path match anywhere in ContentSource. When the window or its
        ' source is Nothing, the pattern does not match and the second margin is used.
        If MyWindow1?.ContentSource?.ToString() Like "*Pages/PageUserInfo.xaml*" Then
            Return New Thickness(2, 0, 0, -20)
        Else
            Return New Thickness(-209, 0, 0, -20)
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
