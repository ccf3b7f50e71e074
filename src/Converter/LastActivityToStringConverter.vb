' Produces the last-activity line for a tab that holds a one-to-one dialog. It reads the user_id
' parameter from the tab's description and finds the dialog through the current MessagesManager.
' It returns an empty string in the designer, for a missing dialog, and for non-user or chat
' peers. Otherwise it joins the online or gendered last-seen text with the formatted activity
' time.
Imports System.Globalization
Imports System.Windows.Data
Imports FirstFloor.ModernUI
Imports MicroVK.Api
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Imports MicroVK.Managers
Namespace Converter
Class LastActivityToStringConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If ModernUIHelper.IsInDesignMode Then Return ""
        Dim tab As MyTabItem = TryCast(value, MyTabItem)
        Dim id As Integer = tab.Description.GetIntParameter("user_id")
        Dim dialog As MessagesManager.MicroVKDialog = ApiClient.CurrentManagers.MessagesManager.GetDialogForPeerId(id)
        Dim user = UserManager.GetUser(id)
        ' Only a dialog with a positive UserId and a ChatId of zero counts. For example, a dialog
        ' with ChatId 7 returns "".
        If dialog Is Nothing OrElse Not dialog.UserId > 0 OrElse Not dialog.ChatId = 0 Then Return ""
        ' An offline status selects the gendered last-seen text, and a missing user passes sex 0.
        Dim res As String = If(Not dialog?.LastActivity?.online, (OtherApi.SexToString(My.Resources.LastActyvity1, If(user Is Nothing, 0, user.sex))), (My.Resources.Online & ", " & My.Resources.LastActivity))
        Return res & " " & OtherApi.DataToString(dialog?.LastActivity?.time)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

End Namespace
