Namespace ApiTypes
    ''' <summary>
    ''' The currency of a price, e.g. id 643 and name "RUB".
    ''' </summary>
    Public Class currency
        Public Property id As Integer
        Public Property name As String
    End Class
End Namespace
