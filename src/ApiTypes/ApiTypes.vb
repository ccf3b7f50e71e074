' Property-only data classes: a status with a link, and a base URL with sticker ids.
Namespace ApiTypes
    Public Class CheskUrl
        Public Property status As String
        Public Property link As String
    End Class
    Public Class Stickers
        Public Property base_url As String
        Public Property sticker_ids As Integer()
    End Class
End Namespace
