Namespace Api.Enums
    ''' <summary>
    ''' none leaves the name case out of the request (ToVKEnum).
    ''' </summary>
    Public Enum NameCases
        none
    End Enum
End Namespace
