Namespace ApiTypes
    ''' <summary>
    ''' A link attachment.
    ''' </summary>
    Public Class link_vk
        ''' <summary>
        ''' The link's own fields are text; only the preview picture below is a structured photo
        ''' object.
        ''' </summary>
        Public Property url As String
        Public Property title As String
        Public Property caption As String
        Public Property description As String
        Public Property photo As photo
    End Class
End Namespace
