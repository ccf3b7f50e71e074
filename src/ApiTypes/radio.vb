' Extends audio with a station name and rating, where setting the name also writes the inherited
' title so both stay equal.
Namespace ApiTypes
Class radio
    Inherits audio

    Private _name As String

    Public Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            title = value
        End Set
    End Property


    Public Property rating As Integer

End Class
End Namespace
