' Turns ids and messages into display data from UserManager's cache: a name for a user or group
' id, the cached user object, a user's photo, and the avatar URL for a message's sender. Each
' converter checks UserManager before reading it. An id that is not cached therefore yields a
' fallback instead of a lookup: the unknown resource, Nothing, or a default camera image URL.
Imports System.Globalization
Imports System.Windows.Data
Imports MicroVK.Api
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Namespace Converter
Public Class ConverterNameGet
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The value is narrowed to Integer implicitly. Positive ids are looked up as users, and
        ' zero or negative ids as groups, so -15 goes to ContainsGroup(-15) unchanged.
        Dim uid As Integer = value
        If uid > 0 Then
            If Not UserManager.Contains(uid) Then
                Return My.Resources.unknown
            Else
                Return UserManager.GetUser(uid).full_name
            End If
        Else
            If Not UserManager.ContainsGroup(uid) Then
                Return My.Resources.unknown
            Else
                Return UserManager.GetGroup(uid).name
            End If
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function

End Class

Public Class ConverterUserGet : Implements IValueConverter
    ''' <summary>
    ''' Returns the whole cached user object, or Nothing when the id is not cached.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim uid As Integer = value
        If Not UserManager.Contains(uid) Then
            Return Nothing
        Else
            Return UserManager.GetUser(uid)
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

Public Class ConverterGetPhoto
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' CInt(value) is converted separately for the check and for the lookup, so both use the
        ' same id.
        If UserManager.Contains(CInt(value)) Then
            Return UserManager.GetUser(CInt(value)).photo
        Else
            Return Nothing
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

Public Class ConverterGetPhotoInDialog
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The default camera URL is returned for a Nothing message, for an outgoing message when
        ' the signed-in user or their photo is missing, and for an incoming message whose sender
        ' is not cached.
        Dim msg As message = CType(value, message)
        Dim url As String = "https://vk.com/images/camera_50.png"
        If msg Is Nothing Then
            Return url
        End If
        ' Outgoing messages show the signed-in user's photo from OtherApi.MyUser. An empty photo
        ' string falls back to the default URL.
        If msg.out Then
            If OtherApi.MyUser IsNot Nothing Then
                If OtherApi.MyUser.photo.Length > 0 Then
                    url = OtherApi.MyUser.photo
                Else
                    Return url
                End If
            Else
                Return url
            End If
        Else
            ' Incoming messages are matched to a cached user by from_id.
            If UserManager.Contains(msg.from_id) Then url = UserManager.GetUser(msg.from_id).photo
        End If
        Return url
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
