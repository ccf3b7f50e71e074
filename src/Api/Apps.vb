' Wraps the apps.get call: Get turns its optional arguments into name/value pairs and awaits
' MicroVkApi.GetResponse for a VKList of apps.
Namespace Api
Partial Public Class Apps
    Inherits Ex.ApiClients.VkClientBase

    Public Async Function [Get](Optional app_id$ = "", Optional app_ids$() = Nothing, Optional platform As Enums.Platforms = Enums.Platforms.none,
            Optional extended As Boolean = False, Optional return_friends As Boolean = False,
            Optional fields As Enums.fields() = Nothing, Optional name_case As Enums.NameCases = Enums.NameCases.none, Optional useServiceToken As Boolean = False, Optional timeout As Integer = 0) As Task(Of VKList(Of ApiTypes.app))
        ' A Nothing app_ids is sent as an empty string so String.Join never receives Nothing, and
        ' {"a","b"} becomes "a,b".
        Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.app))("apps.get", {{"app_id", app_id}, {"app_ids", If(app_ids Is Nothing, "", String.Join(",", app_ids))}, {"platform", platform.ToVKEnum}, {"extended", extended.ToVKInt},
            {"return_friends", return_friends.ToVKInt}, {"fields", fields.ToVKEnums}, {"name_case", name_case.ToVKEnum}}, useServiceToken, timeout)
    End Function

End Class
End Namespace
