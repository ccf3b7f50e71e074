' Chooses one of a photo's size-specific URLs, and works only when the instance is a photo; any
' other type gets "". UpdatePhotoFromSize falls back to GetPhotoMaxSize when no fitting size is
' filled in.
Imports System.Windows

Namespace ApiTypes
Public Class AttachmentHelper


    ''' <summary>
    ''' The target is the larger side, unless the height is under 150, in which case the height
    ''' decides. For 200x100 the target is 100, so photo_130 is used, or photo_604 if photo_130 is
    ''' empty. For 800x600 the target is 800, so photo_807 is used.
    ''' </summary>
    Public Function UpdatePhotoFromSize(availableSize As Size) As String
        Dim result = ""

        If TypeOf (Me) Is photo Then
            Dim photo = TryCast(Me, photo)
            Dim size = Math.Max(availableSize.Width, availableSize.Height)
            If availableSize.Height < 150 Then size = availableSize.Height

            ' Each branch needs both the limit to hold and the URL to be non-empty, so an empty
            ' small size falls through to the next larger one.
            If size <= 75 AndAlso Not photo.photo_75.IsNullOrEmpty() Then
                result = photo.photo_75
            ElseIf size <= 130 AndAlso Not photo.photo_130.IsNullOrEmpty() Then
                result = photo.photo_130
            ElseIf size <= 604 AndAlso Not photo.photo_604.IsNullOrEmpty() Then
                result = photo.photo_604
            ElseIf size <= 807 AndAlso Not photo.photo_807.IsNullOrEmpty() Then
                result = photo.photo_807
            ElseIf size <= 1280 AndAlso Not photo.photo_1280.IsNullOrEmpty() Then
                result = photo.photo_1280
            ElseIf size <= 2560 AndAlso Not photo.photo_2560.IsNullOrEmpty() Then
                result = photo.photo_2560
            Else
                result = GetPhotoMaxSize()
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the largest non-empty URL, from photo_2560 down to photo_75, or "" if every size is
    ''' empty.
    ''' </summary>
    Public Function GetPhotoMaxSize() As String
        Dim result = ""

        If TypeOf (Me) Is photo Then
            Dim photo = TryCast(Me, photo)

            If Not photo.photo_2560.IsNullOrEmpty() Then
                result = photo.photo_2560
            ElseIf Not photo.photo_1280.IsNullOrEmpty() Then
                result = photo.photo_1280
            ElseIf Not photo.photo_807.IsNullOrEmpty() Then
                result = photo.photo_807
            ElseIf Not photo.photo_604.IsNullOrEmpty() Then
                result = photo.photo_604
            ElseIf Not photo.photo_130.IsNullOrEmpty() Then
                result = photo.photo_130
            ElseIf Not photo.photo_75.IsNullOrEmpty Then
                result = photo.photo_75
            End If
        End If
        Return result
    End Function
End Class
End Namespace
