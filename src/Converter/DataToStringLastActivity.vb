' Builds an "online" or "last seen" line for a user from a GetUserInfo value and appends the
' formatted activity time. It also consults the current account's offline flag. In the designer it
' returns the current time instead.
Imports System.Globalization
Imports System.Windows.Data
Imports FirstFloor.ModernUI
Imports MicroVK.Api
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes
Namespace Converter
Class DataToStringLastActivity
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If ModernUIHelper.IsInDesignMode Then Return Now
        If Not value Is Nothing Then
            Dim dd As GetUserInfo = CType(value, GetUserInfo)
            Dim res As String
            ' Within 20 seconds of going offline, the signed-in user's own status is forced
            ' offline on the passed object, so the change stays on it. For example, SetOfflineTime
            ' 5 seconds ago for the same id sets online to False. Any call that fails this check,
            ' including one for another user, clears IsSetOffline.
            If ApiClient.CurrentClient.Account.IsSetOffline AndAlso DateDiff(DateInterval.Second, ApiClient.CurrentClient.Account.SetOfflineTime, Now) < 20 AndAlso OtherApi.MyUser?.id = dd.user?.id Then
                dd.lastActivity.online = False
            Else
                ApiClient.CurrentClient.Account.IsSetOffline = False
            End If
            If Not dd.lastActivity.online Then
                ' SexToString picks the gendered form of the last-activity text; a missing user
                ' passes sex 0.
                res = OtherApi.SexToString(My.Resources.LastActyvity1, If(dd.user Is Nothing, 0, dd.user.sex))
            Else
                res = My.Resources.Online & ", " & My.Resources.LastActivity
            End If
            Return res & " " & OtherApi.DataToString(dd.lastActivity.time)
        End If
        Return Nothing
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
