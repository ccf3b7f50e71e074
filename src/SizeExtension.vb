' Rescales a Size to a target width or height while keeping its aspect ratio. With stretch False,
' a target larger than the current size is lowered to it. For example, LimitHeight((200, 100),
' 130) gives (260, 130) with stretch and (200, 100) without.
Imports System.Runtime.CompilerServices
Imports System.Windows

Module SizeExtension

    <Extension()>
    Public Function Limit(s As Size, width As Double, height As Double, stretch As Boolean) As Size
        Return LimitHeight(LimitWidth(s, width, stretch), height, stretch)
    End Function

    <Extension()>
    Public Function LimitHeight(s As Size, height As Double, stretch As Boolean) As Size
        If Not stretch AndAlso height > s.Height Then height = s.Height
        Return New Size(s.Width / (s.Height / height), height)
    End Function

    <Extension()>
    Public Function LimitWidth(s As Size, width As Double, stretch As Boolean) As Size
        If Not stretch AndAlso width > s.Width Then width = s.Width
        Return New Size(width, width * s.Height / s.Width)
    End Function

End Module
