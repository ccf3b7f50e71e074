Namespace ApiTypes
''' <summary>
''' Plain record of rating, name, url and teg, without the audio base that radio has.
''' </summary>
Class radio_debug
    Public Property rating As Integer
    Public Property name As String
    Public Property url As String
    Public Property teg As String
End Class
End Namespace
