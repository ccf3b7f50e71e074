' Picks one URL from the size-specific photo links. It does this only when the running instance is
' actually a `photo`, since both methods start with `TryCast(Me, photo)`; otherwise they return an
' empty string. `UpdatePhotoFromSize` picks the smallest non-empty variant whose size limit covers
' the requested size. When none fits, it falls back to `GetPhotoMaxSize`.
Imports System.Windows
Imports MicroVK.Api

Namespace types
Public Class AttachmentHelper
    Public Function UpdatePhotoFromSize(avariableSize As Size) As String
        Dim src As String = ""
        Dim m = TryCast(Me, photo)
        If m IsNot Nothing Then
            ' A height under 150 overrides the larger side. For example, a 300x100 area gives a
            ' size of 100, and that selects `photo_130` when it is set.
            Dim size As Double = Math.Max(avariableSize.Width, avariableSize.Height)'можно тут авы выбирать
            If avariableSize.Height < 150 Then size = avariableSize.Height
            ' An empty variant falls through to the next larger limit. For example, a size of 100
            ' with `photo_130` empty picks `photo_604`.
            If size <= 75 AndAlso Not m.photo_75.IsNullOrEmpty Then
                src = m.photo_75

            ElseIf size <= 130 AndAlso Not m.photo_130.IsNullOrEmpty Then
                src = m.photo_130

            ElseIf size <= 604 AndAlso Not m.photo_604.IsNullOrEmpty Then
                src = m.photo_604

            ElseIf size <= 807 AndAlso Not m.photo_807.IsNullOrEmpty Then
                src = m.photo_807

            ElseIf size <= 1280 AndAlso Not m.photo_1280.IsNullOrEmpty Then
                src = m.photo_1280

            ElseIf size <= 2560 AndAlso Not m.photo_2560.IsNullOrEmpty Then
                src = m.photo_2560

            Else
                ' This is reached when the size exceeds 2560 or no covering variant is set.
                src = GetPhotoMaxSize()
            End If
        End If
        Return src
    End Function
    Public Function GetPhotoMaxSize() As String
        Dim src = ""
        Dim m = TryCast(Me, photo)
        If m IsNot Nothing Then
            ' Checks variants from largest to smallest and returns the first non-empty one, or an
            ' empty string if none is set.
            If Not m.photo_2560.IsNullOrEmpty Then
                src = m.photo_2560
            ElseIf Not m.photo_1280.IsNullOrEmpty Then
                src = m.photo_1280
            ElseIf Not m.photo_807.IsNullOrEmpty Then
                src = m.photo_807
            ElseIf Not m.photo_604.IsNullOrEmpty Then
                src = m.photo_604
            ElseIf Not m.photo_130.IsNullOrEmpty Then
                src = m.photo_130
            ElseIf Not m.photo_75.IsNullOrEmpty Then
                src = m.photo_75
            End If
        End If
        Return src
    End Function
End Class
End Namespace
