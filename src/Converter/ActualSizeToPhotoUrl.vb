' Picks an image source for the photo attachment currently selected in a FlipView, sized to the
' control's on-screen extent. Convert measures the FlipView in screen pixels and asks PhotoEx for
' a URL suited to that size. It then turns the URL into an ImageSource. Any exception is reported
' to MetricaManager and yields Nothing.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports MahApps.Metro.Controls
Imports MicroVK.Api
Imports MicroVK.ApiTypes
Imports Point = System.Windows.Point
Namespace Converter
Class ActualSizeToPhotoUrl
    Implements IMultiValueConverter

    Public Function Convert(values As Object(), targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Dim url = ""
        Dim fw As FlipView = TryCast(values(0), FlipView)
        Dim atch As attachment = TryCast(fw?.SelectedItem, attachment)
        Try
            ' Subtracting the screen point of the top-left corner from that of the bottom-right
            ' gives width and height in screen units, so any display scaling is included. For
            ' example, corners at (100,50) and (900,650) give an 800 by 600 size. If values(0) is
            ' not a FlipView, fw is Nothing, this line throws, and the Catch handles it.
            Dim dest As Vector = fw.PointToScreen(New Point(fw.ActualWidth, fw.ActualHeight)) - fw.PointToScreen(New Point(0, 0))
            ' Only photo attachments get a URL; for any other type, url keeps its initial value.
            If atch?.type = Enums.AttachmentsTypes.photo Then _
                url = PhotoEx.GetUrlFromSize(atch.photo, New Size(dest.X, dest.Y))
            Return New ImageSourceConverter().ConvertFromString(url)
        Catch ex As Exception
            MetricaManager.ReportError(ex.Message, ex)
            Return Nothing
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetTypes As Type(), parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

End Namespace
