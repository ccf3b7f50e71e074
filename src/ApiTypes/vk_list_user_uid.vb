' Minimal user entry holding an id, a photo string and a full name, with no behavior.
Imports FirstFloor.ModernUI.Presentation
Imports MicroVK.Api
Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex
Imports Newtonsoft.Json

Namespace ApiTypes


    Public Class vk_list_user_uid
        Public Property user_id As Integer
        Public Property photo As String
        Public Property full_name As String
    End Class
End Namespace
