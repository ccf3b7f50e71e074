' Holds a grid cell's numeric value, merge and creation flags, and its current and previous
' coordinates. X and Y read and write through the Position object.
Namespace _2048.Model

Public Class Cell

    Public Sub New(X As Integer, Y As Integer)
        Position = New Coordinate(X, Y)
    End Sub

    Public Property Value As Integer
    Public Property WasMerged As Boolean
    Public Property WasCreated As Boolean

    Public Property Position As Coordinate
    Public Property X As Integer
        Get
            Return Position.X
        End Get
        Set(value As Integer)
            ' This changes the Coordinate object itself, so if PreviousPosition refers to the same
            ' object, it changes too.
            Position.X = value
        End Set
    End Property
    Public Property Y As Integer
        Get
            Return Position.Y
        End Get
        Set(value As Integer)
            Position.Y = value
        End Set
    End Property
    Public Property PreviousPosition As Coordinate

    Function IsEmpty() As Boolean
        ' Zero marks an empty cell, so a new Cell starts out empty.
        Return Value = 0
    End Function
End Class
End Namespace
