Imports System.Globalization
Imports System.Windows.Data
Namespace Converter
''' <summary>
''' WPF binding converter that turns a notification type value into display text; it reads only the
''' value and ignores targetType, parameter and culture.
''' </summary>
Class NotificationTypeToString
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Maps a notification type number to its localized label. Private-message text and chat
        ' text each have their own label. Types not listed, including "other", keep the unknown
        ' label.
        Dim vnt As Integer = value
        Dim res = My.Resources.unknown
        ' Enum members compare as their integer values, and only the first matching Case runs.
        Select Case vnt
            Case Api.Ex.VkNotificationType.text_in_ls
                res = My.Resources.NotifycationConvert3
            Case Api.Ex.VkNotificationType.text_in_chat
                res = My.Resources.NotifycationConvert4
            Case Api.Ex.VkNotificationType.sended_ok
                res = My.Resources.SendSuccessfully
            Case Api.Ex.VkNotificationType.invite_in_chat
                res = My.Resources.NotifycationConvert8
            Case Api.Ex.VkNotificationType.kick_from_chat
                res = My.Resources.NotifycationConvert9
            Case Api.Ex.VkNotificationType.get_like
                res = My.Resources.NotifycationConvert61
            Case Api.Ex.VkNotificationType.copy_post
                res = My.Resources.NotifycationConvert62
        End Select
        Return res
    End Function

    ''' <summary>
    ''' One-way only: a two-way or one-way-to-source binding on this converter throws when the
    ''' target pushes a value back.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
