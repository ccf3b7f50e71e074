' Picks a preview image URL for a photo, video or document attachment. With the parameter "item",
' it sizes the preview by the attachment's own dimensions. Without it, it uses fixed larger
' previews. Other attachment types keep the empty initial URL.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports MicroVK.Api
Imports MicroVK.ApiTypes
Namespace Converter
Class PhotoSizeToUrl
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            Return Nothing
        End If
        Dim at = CType(value, attachment)
        Dim url = ""
        ' The parameter is compared as a string, so a Nothing parameter takes the fixed-size
        ' branch.
        If parameter?.ToString() = "item" Then
            If at.type = Enums.AttachmentsTypes.photo Then
                ' The attachment's width and height are limited against a height of 150 before
                ' being passed to PhotoEx.GetUrlFromSize.
                url = PhotoEx.GetUrlFromSize(at.photo, SizeExtension.LimitHeight(New Size(at.Width, at.Height), 150, True))
            ElseIf at.type = Enums.AttachmentsTypes.video Then
                ' The first threshold the width fits chooses the video thumbnail. Width 200 uses
                ' photo_320. Width 500 uses photo_640, or photo_320 when photo_640 is empty. A
                ' width above 640 leaves url empty.
                If at.Width <= 130 Then
                    url = at.video.photo_130
                Else
                    If at.Width <= 320 Then
                        url = at.video.photo_320
                    Else
                        If at.Width <= 640 Then
                            url = If(IsNullOrEmpty(at.video.photo_640), at.video.photo_320, at.video.photo_640)
                        End If
                    End If
                End If
            ElseIf at.type = Enums.AttachmentsTypes.doc Then
                ' Documents use photo_100 up to width 100 and photo_130 above it; a missing
                ' preview gives an empty URL.
                If at.Width <= 100 Then
                    url = If(IsNullOrEmpty(at.doc.photo_100), "", at.doc.photo_100)
                Else
                    url = If(IsNullOrEmpty(at.doc.photo_130), "", at.doc.photo_130)
                End If
            End If
        Else
            If at.type = Enums.AttachmentsTypes.photo Then
                ' Photos are requested for a 604 by 604 area regardless of their own size.
                url = PhotoEx.GetUrlFromSize(at.photo, New Size(604, 604))
            Else
                If at.type = Enums.AttachmentsTypes.video Then
                    ' Videos prefer photo_640 and fall back to photo_320 when it is empty.
                    url = If(IsNullOrEmpty(at.video.photo_640), at.video.photo_320, at.video.photo_640)
                Else
                    If at.type = Enums.AttachmentsTypes.doc Then
                        url = If(IsNullOrEmpty(at.doc.photo_130), "", at.doc.photo_130)
                    End If
                End If
            End If
        End If
        Return url
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
