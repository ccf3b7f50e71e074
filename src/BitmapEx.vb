' Converts a GDI+ Bitmap to a WPF BitmapSource by writing it as BMP bytes into memory and decoding
' those bytes.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Media.Imaging

Module BitmapEx
    Public Function BitmapToImageSource(ByVal bitmap As Bitmap) As BitmapSource
        Using memory = New MemoryStream()
            bitmap.Save(memory, ImageFormat.Bmp)
            memory.Position = 0
            Dim bitmapImage = New BitmapImage()
            bitmapImage.BeginInit()
            bitmapImage.StreamSource = memory
            ' OnLoad decodes the image during EndInit, so it stays usable after the Using block
            ' disposes the stream.
            bitmapImage.CacheOption = BitmapCacheOption.OnLoad
            bitmapImage.EndInit()

            Return bitmapImage
        End Using
    End Function
End Module
