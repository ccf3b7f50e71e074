Namespace Api.Enums
    ''' <summary>
    ''' none leaves the platform out of the request (ToVKEnum).
    ''' </summary>
    Public Enum Platforms
        none
    End Enum
End Namespace
