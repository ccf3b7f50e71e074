Namespace Api.Enums
    ''' <summary>
    ''' Extra profile fields a request can ask for; ToVKEnums joins them with commas.
    ''' </summary>
    Public Enum fields
        photo_50
        photo_100
    End Enum
End Namespace
