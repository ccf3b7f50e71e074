Imports MicroVK._2048.Model

Namespace _2048

Public Enum Direction
    Up
    Down
    Left
    Right
End Enum

''' <summary>
''' The rules of 2048 on a 4x4 grid of cells; X is the column and Y the row, (0, 0) the top left.
''' </summary>
Public Class GameBoard
    Public Const Size As Integer = 4
    Public Const WinValue As Integer = 2048

    Private ReadOnly random As Random

    Public Sub New(random As Random)
        Me.random = random
        NewGame()
    End Sub

    Public Property Cells As Cell(,)
    Public Property Score As Integer

    ''' <summary>
    ''' Empties the grid, resets the score and places two random tiles.
    ''' </summary>
    Public Sub NewGame()
        Cells = New Cell(Size - 1, Size - 1) {}
        For x = 0 To Size - 1
            For y = 0 To Size - 1
                Cells(x, y) = New Cell(x, y)
            Next
        Next
        Score = 0
        AddRandomTile()
        AddRandomTile()
    End Sub

    ''' <summary>
    ''' Puts a 2 (a 4 one time in ten) on a random empty cell and marks it WasCreated.
    ''' </summary>
    Public Sub AddRandomTile()
        Dim empty = Cells.Cast(Of Cell)().Where(Function(c) c.IsEmpty()).ToList()
        If empty.Count = 0 Then Return
        Dim cell = empty(random.Next(empty.Count))
        cell.Value = If(random.Next(10) = 0, 4, 2)
        cell.WasCreated = True
    End Sub

    ''' <summary>
    ''' Slides every tile toward the direction, merging equal neighbours once per move, and adds a
    ''' random tile when anything moved. Returns whether the grid changed.
    ''' </summary>
    Public Function Move(direction As Direction) As Boolean
        Dim changed = False
        For Each cell In Cells
            cell.WasMerged = False
            cell.WasCreated = False
            cell.PreviousPosition = Nothing
        Next
        For i = 0 To Size - 1
            ' The line's cells, starting from the edge the tiles slide to.
            Dim line = Enumerable.Range(0, Size).Select(
                Function(k)
                    Select Case direction
                        Case Direction.Left : Return Cells(k, i)
                        Case Direction.Right : Return Cells(Size - 1 - k, i)
                        Case Direction.Up : Return Cells(i, k)
                        Case Else : Return Cells(i, Size - 1 - k)
                    End Select
                End Function).ToArray()
            If MoveLine(line) Then changed = True
        Next
        If changed Then AddRandomTile()
        Return changed
    End Function

    Private Function MoveLine(line As Cell()) As Boolean
        Dim tiles = line.Where(Function(c) Not c.IsEmpty()).
            Select(Function(c) Tuple.Create(c.Value, New Coordinate(c.X, c.Y))).ToList()
        For Each cell In line
            cell.Value = 0
        Next
        Dim changed = False
        Dim target = 0
        Dim i = 0
        While i < tiles.Count
            Dim cell = line(target)
            cell.Value = tiles(i).Item1
            cell.PreviousPosition = tiles(i).Item2
            If i + 1 < tiles.Count AndAlso tiles(i + 1).Item1 = cell.Value Then
                cell.Value *= 2
                cell.WasMerged = True
                Score += cell.Value
                i += 1
            End If
            If cell.WasMerged OrElse cell.PreviousPosition.X <> cell.X OrElse cell.PreviousPosition.Y <> cell.Y Then changed = True
            i += 1
            target += 1
        End While
        Return changed
    End Function

    ''' <summary>
    ''' A tile of WinValue or more is on the grid.
    ''' </summary>
    Public Function IsWon() As Boolean
        Return Cells.Cast(Of Cell)().Any(Function(c) c.Value >= WinValue)
    End Function

    ''' <summary>
    ''' No cell is empty and no two neighbours are equal, so no move is left.
    ''' </summary>
    Public Function IsOver() As Boolean
        For x = 0 To Size - 1
            For y = 0 To Size - 1
                Dim v = Cells(x, y).Value
                If v = 0 Then Return False
                If x + 1 < Size AndAlso Cells(x + 1, y).Value = v Then Return False
                If y + 1 < Size AndAlso Cells(x, y + 1).Value = v Then Return False
            Next
        Next
        Return True
    End Function
End Class
End Namespace
