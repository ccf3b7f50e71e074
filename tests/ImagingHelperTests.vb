Imports System.Drawing
Imports System.IO
Imports MicroVK.CSharp.Others

Public Class ImagingHelperTests
    <Fact>
    Public Sub ConvertToIconWritesAnIconOfTheAskedSizeHoldingThePicture()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Try
            Dim jpg = Path.Combine(folder, "avatar.jpg")
            Dim ico = Path.Combine(folder, "avatar.ico")
            Using picture As New Bitmap(100, 60)
                Using g = Graphics.FromImage(picture)
                    g.Clear(Color.Red)
                End Using
                picture.Save(jpg, Imaging.ImageFormat.Jpeg)
            End Using

            ImagingHelper.ConvertToIcon(jpg, ico, 48, False)

            Dim bytes = File.ReadAllBytes(ico)
            Assert.Equal({0, 0, 1, 0, 1, 0, 48, 48}, bytes.Take(8).Select(Function(b) CInt(b)))
            Dim length = BitConverter.ToInt32(bytes, 14)
            Dim offset = BitConverter.ToInt32(bytes, 18)
            Assert.Equal(bytes.Length, offset + length)
            Using inner As New MemoryStream(bytes, offset, length), image As New Bitmap(inner)
                Assert.Equal(New Size(48, 48), image.Size)
                ' Stretched over the whole square: the corner is the picture's red, not a ground.
                Dim corner = image.GetPixel(0, 0)
                Assert.True(corner.R > 200 AndAlso corner.G < 60 AndAlso corner.A = 255, corner.ToString())
            End Using
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
