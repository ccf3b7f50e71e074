' Maps a user id to that user's first name from UserManager's cache, or to the unknown resource
' when the id is not cached. The value is narrowed to Integer implicitly, and every id is treated
' as a user id.
Imports System.Globalization
Imports System.Windows.Data
Namespace Converter
Class GetFirstName
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim peerId As Integer = value
        Dim result As String
        If Not UserManager.Contains(peerId) Then
            result = My.Resources.unknown
        Else
            result = UserManager.GetUser(peerId).first_name
        End If
        Return result
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function

End Class
End Namespace
