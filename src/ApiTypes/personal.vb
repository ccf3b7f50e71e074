Namespace ApiTypes
    ''' <summary>
    ''' The life-position block of a profile.
    ''' </summary>
    Public Class personal
        ''' <summary>
        ''' political, people_main, life_main, smoking and alcohol are held as integer codes rather
        ''' than text, while langs can hold several values as an array.
        ''' </summary>
        Public Property political As Integer
        Public Property langs As String()
        Public Property religion As String
        Public Property inspired_by As String
        Public Property people_main As Integer
        Public Property life_main As Integer
        Public Property smoking As Integer
        Public Property alcohol As Integer
    End Class
End Namespace
