' Lists single-letter photo size codes; s is value zero and the default.
Namespace Api.Enums
    Public Enum PhotoSizeTypes
        s
        m
        x
        o
        p
        q
        r
        y
        z
        w
    End Enum
End Namespace
