Imports System.IO
Imports Gdi = System.Drawing

Namespace CSharp.Others
    ''' <summary>Turns pictures into Windows icons.</summary>
    Public Class ImagingHelper
        ''' <summary>
        ''' Writes the picture in inputPath as an .ico of one size x size image, kept inside as PNG
        ''' (as Windows reads icons since Vista). With preserveAspectRatio the picture is fitted into
        ''' the square and centred on a transparent ground; without it the picture fills the square.
        ''' </summary>
        Public Shared Sub ConvertToIcon(inputPath As String, outputPath As String, size As Integer, preserveAspectRatio As Boolean)
            Dim png As Byte()
            Using picture = Gdi.Image.FromFile(inputPath), square As New Gdi.Bitmap(size, size),
                  graphics = Gdi.Graphics.FromImage(square), stream As New MemoryStream
                Dim width = size, height = size
                If preserveAspectRatio Then
                    Dim scale = Math.Min(size / picture.Width, size / picture.Height)
                    width = CInt(picture.Width * scale)
                    height = CInt(picture.Height * scale)
                End If
                graphics.InterpolationMode = Gdi.Drawing2D.InterpolationMode.HighQualityBicubic
                ' Mirrored beyond its edges, the picture keeps its border pixels opaque when scaled.
                Using attributes As New Gdi.Imaging.ImageAttributes
                    attributes.SetWrapMode(Gdi.Drawing2D.WrapMode.TileFlipXY)
                    graphics.DrawImage(picture, New Gdi.Rectangle((size - width) \ 2, (size - height) \ 2, width, height),
                                       0, 0, picture.Width, picture.Height, Gdi.GraphicsUnit.Pixel, attributes)
                End Using
                square.Save(stream, Gdi.Imaging.ImageFormat.Png)
                png = stream.ToArray()
            End Using

            Using writer As New BinaryWriter(File.Create(outputPath))
                ' The header: reserved, type 1 (icon), one image.
                writer.Write(0S)
                writer.Write(1S)
                writer.Write(1S)
                ' The image's entry: width and height (0 stands for 256), no palette, reserved,
                ' one plane, 32 bits a pixel, then the data's length and its offset (6 + 16).
                writer.Write(CByte(size Mod 256))
                writer.Write(CByte(size Mod 256))
                writer.Write(CByte(0))
                writer.Write(CByte(0))
                writer.Write(1S)
                writer.Write(32S)
                writer.Write(png.Length)
                writer.Write(22)
                writer.Write(png)
            End Using
        End Sub
    End Class
End Namespace
