Imports System.Windows.Data
Imports System.Globalization
Imports MicroVK.My.Resources

Namespace Converter
Class NotyficationTypeToString
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Codes that are not listed, and Nothing (which CInt turns into 0), return the unknown
        ' resource. A value that cannot be read as a number throws.
        Select Case CInt(value)
            Case Api.Ex.VkNotificationType.text_in_ls
                Return NotifycationConvert3
            Case Api.Ex.VkNotificationType.text_in_chat
                Return NotifycationConvert4
            ' sended_ok (41) is the only case that uses SendSuccessfully rather than a
            ' NotifycationConvert resource.
            Case Api.Ex.VkNotificationType.sended_ok
                Return SendSuccessfully
            Case Api.Ex.VkNotificationType.invite_in_chat
                Return NotifycationConvert8
            Case Api.Ex.VkNotificationType.kick_from_chat
                Return NotifycationConvert9
            Case Api.Ex.VkNotificationType.get_like
                Return NotifycationConvert61
            Case Api.Ex.VkNotificationType.copy_post
                Return NotifycationConvert62
        End Select
        Return unknown
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
End Namespace
