' Converts a System.Drawing bitmap to a WPF BitmapSource through an in-memory BMP stream.
Imports System.IO
Imports System.Windows.Media.Imaging
Imports System.Drawing.Imaging
Imports System.Drawing

Module BitampEx
    Function BitmapToImageSource(ByVal bitmap As Bitmap) As BitmapSource
        Using memory As New MemoryStream()
            bitmap.Save(memory, ImageFormat.Bmp)
            memory.Position = 0

            Dim bitmapImage As New BitmapImage()
            bitmapImage.BeginInit()
            bitmapImage.StreamSource = memory
            ' OnLoad decodes everything at EndInit, so the image stays usable after the Using
            ' block disposes the stream.
            bitmapImage.CacheOption = BitmapCacheOption.OnLoad
            bitmapImage.EndInit()

            Return bitmapImage
        End Using
    End Function
End Module
