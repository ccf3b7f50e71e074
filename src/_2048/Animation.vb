' Shared helpers that build a PropertyPath from a string, and a DoubleAnimation from optional From
' and To values and a duration.
Imports System.Windows
Imports System.Windows.Media.Animation

Namespace _2048
Class Animation
    Public Shared Function CreatePropertyPath(property_path As String) As PropertyPath
        Return New PropertyPath(property_path)
    End Function
    Public Shared Function CreateDoubleAnimation(fromValue As Double?, toValue As Double?, duration_ticks As Long) As DoubleAnimation
        Dim d As New DoubleAnimation()
        d.From = fromValue
        d.[To] = toValue
        ' The duration is in TimeSpan ticks of 100 nanoseconds, so 2,000,000 ticks gives 0.2
        ' seconds.
        d.Duration = New Duration(New TimeSpan(duration_ticks))
        Return d
    End Function
End Class
End Namespace
