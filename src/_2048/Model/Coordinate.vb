' A mutable pair of integers used for cell positions.
Namespace _2048.Model

Public Class Coordinate

    Public Sub New(X As Integer, Y As Integer)
        Me.X = X
        Me.Y = Y
    End Sub

    Public Property X As Integer
    Public Property Y As Integer
End Class
End Namespace
