Imports System.Runtime.CompilerServices

Namespace ApiTypes
    ''' <summary>
    ''' Picks the copy of a photo to load for the room it will fill, from photo.sizes.
    ''' </summary>
    Public Module PhotoEx
        ''' <summary>
        ''' The side each size letter stands for when a copy does not give its own width and
        ''' height. o, p, q and r are cropped copies and are never picked.
        ''' </summary>
        Private ReadOnly NominalSides As New Dictionary(Of String, Integer) From {
            {"s", 75}, {"m", 130}, {"x", 604}, {"y", 807}, {"z", 1080}, {"w", 2560}}

        ''' <summary>
        ''' The smallest copy whose longer side covers the longer side of availableSize, or the
        ''' largest copy when none does. An area under 150 high is sized by its height alone, so
        ''' 300x100 needs 100. "" when the photo has no usable copy.
        ''' </summary>
        <Extension>
        Public Function GetUrlFromSize(photo As photo, availableSize As Size) As String
            Dim copies = If(photo?.sizes, {}).Where(Function(copy) NominalSides.ContainsKey(copy.type)).
                OrderBy(Function(copy) Side(copy)).ToList()
            If copies.Count = 0 Then Return ""
            Dim need = Math.Max(availableSize.Width, availableSize.Height)
            If availableSize.Height < 150 Then need = availableSize.Height
            Return If(copies.FirstOrDefault(Function(copy) Side(copy) >= need), copies.Last()).url
        End Function

        ''' <summary>The copy for a square of the given side.</summary>
        <Extension>
        Public Function UpdatePhotoFromSide(photo As photo, side As Integer) As String
            Return GetUrlFromSize(photo, New Size(side, side))
        End Function

        Private Function Side(copy As vk_image_with_type) As Integer
            Dim ownSide = Math.Max(copy.width, copy.height)
            Return If(ownSide > 0, ownSide, NominalSides(copy.type))
        End Function
    End Module
End Namespace
