Imports System.Windows.Media.Animation
Imports MicroVK._2048.Model

Namespace _2048

''' <summary>
''' The 2048 page shown in the main window's flyout: draws the GameBoard and moves it with the arrow keys.
''' </summary>
Partial Public Class Game2048
    ''' <summary>
    ''' Tiles are CellSize square, with Gap between them and at the board's edges.
    ''' </summary>
    Private Const CellSize As Double = 80
    Private Const Gap As Double = 4
    Private Const AnimationTicks As Long = 1000000

    ''' <summary>
    ''' Colors are indexed by log2(value) − 1: 2 takes index 0 and 2048 takes index 10. Every value
    ''' from 4096 up shares the last color.
    ''' </summary>
    Private Shared ReadOnly TileColors As String() = {"#EEE4DA", "#EDE0C8", "#F2B179", "#F59563", "#F67C5F",
        "#F65E3B", "#EDCF72", "#EDCC61", "#EDC850", "#EDC53F", "#EDC22E", "#3C3A32"}

    ''' <summary>
    ''' One board lives for the page's whole life; NewGame resets it in place.
    ''' </summary>
    Private ReadOnly game As New GameBoard(New Random())

    Private Sub Game2048_Loaded(sender As Object, e As RoutedEventArgs)
        Draw()
        ' The page must hold focus for PreviewKeyDown to get the arrow keys; a mouse click takes
        ' focus back.
        Focus()
    End Sub

    Private Sub Game2048_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Focus()
    End Sub

    Private Sub NewGameButton_Click(sender As Object, e As RoutedEventArgs)
        game.NewGame()
        MessageBorder.Visibility = Visibility.Collapsed
        Draw()
        Focus()
    End Sub

    Private Sub Game2048_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        Dim direction As Direction
        Select Case e.Key
            Case Key.Up : direction = Direction.Up
            Case Key.Down : direction = Direction.Down
            Case Key.Left : direction = Direction.Left
            Case Key.Right : direction = Direction.Right
            Case Else : Return
        End Select
        ' Marking arrows handled keeps them from moving focus or scrolling.
        e.Handled = True
        ' The win state is read before the move, so the win message appears only on the move that
        ' first reaches it, and play can go on afterwards.
        Dim wasWon = game.IsWon()
        ' Draw runs only when Move returns True.
        If game.Move(direction) Then Draw()
        ' Game over is checked first, so it wins over the win message. Any other arrow press hides
        ' a shown message.
        If game.IsOver() Then
            ShowMessage("Игра окончена")
        ElseIf Not wasWon AndAlso game.IsWon() Then
            ShowMessage("Вы победили!")
        Else
            MessageBorder.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Sub ShowMessage(text As String)
        MessageText.Text = text
        MessageBorder.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Redraws the grid and the score; tiles slide from PreviousPosition, new ones pop in and merged ones pulse.
    ''' </summary>
    Private Sub Draw()
        ' The best score is raised in the settings as soon as the current score passes it.
        If game.Score > My.Settings.BestScore2048 Then My.Settings.BestScore2048 = game.Score
        ScoreText.Text = "Счёт: " & game.Score
        BestText.Text = "Рекорд: " & My.Settings.BestScore2048
        ' Every tile is rebuilt on each draw; the animations alone make tiles look as if they
        ' move.
        BoardCanvas.Children.Clear()
        Dim sb As New Storyboard()
        For Each cell As Cell In game.Cells
            ' An empty slot is drawn under every cell, and the value tile is added on top of it.
            BoardCanvas.Children.Add(CreateTile(cell.X, cell.Y, 0))
            If cell.IsEmpty() Then Continue For
            Dim tile = CreateTile(cell.X, cell.Y, cell.Value)
            BoardCanvas.Children.Add(tile)
            Dim from = cell.PreviousPosition
            ' A moved tile slides from its old spot. Going from x=0 to x=2, Left animates from 4
            ' to 172.
            If from IsNot Nothing Then
                Animate(sb, tile, "(Canvas.Left)", Offset(from.X), Offset(cell.X))
                Animate(sb, tile, "(Canvas.Top)", Offset(from.Y), Offset(cell.Y))
            End If
            If cell.WasCreated OrElse cell.WasMerged Then
                ' New tiles grow from 0, and merged tiles shrink from 1.2 back to 1.
                Dim start = If(cell.WasCreated, 0, 1.2)
                Animate(sb, tile, "(UIElement.RenderTransform).(ScaleTransform.ScaleX)", start, 1)
                Animate(sb, tile, "(UIElement.RenderTransform).(ScaleTransform.ScaleY)", start, 1)
            End If
        Next
        ' A single storyboard starts all the tile animations together.
        sb.Begin()
    End Sub

    Private Shared Function Offset(index As Integer) As Double
        ' Offset(3) = 4 + 3 × 84 = 256.
        Return Gap + index * (CellSize + Gap)
    End Function

    ''' <summary>
    ''' A tile of the value at the cell (x, y); a value of 0 draws the empty slot.
    ''' </summary>
    Private Shared Function CreateTile(x As Integer, y As Integer, value As Integer) As Border
        ' The value 8 gives log2 = 3 and so index 2; the Min caps large values at the last color.
        Dim background = If(value = 0, "#CDC1B4", TileColors(Math.Min(CInt(Math.Log(value, 2)) - 1, TileColors.Length - 1)))
        Dim tile As New Border With {
            .Width = CellSize, .Height = CellSize, .CornerRadius = New CornerRadius(4),
            .Background = New BrushConverter().ConvertFromString(background),
            .RenderTransformOrigin = New Point(0.5, 0.5), .RenderTransform = New ScaleTransform()}
        Canvas.SetLeft(tile, Offset(x))
        Canvas.SetTop(tile, Offset(y))
        If value > 0 Then
            Dim text = value.ToString()
            ' The font size shrinks with the digit count: 32 up to two digits, 26 for three, 20
            ' beyond. Text is dark for 2 and 4 and light otherwise.
            tile.Child = New TextBlock With {
                .Text = text, .FontWeight = FontWeights.Bold,
                .FontSize = If(text.Length < 3, 32, If(text.Length = 3, 26, 20)),
                .Foreground = New BrushConverter().ConvertFromString(If(value <= 4, "#776E65", "#F9F6F2")),
                .HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Center}
        End If
        Return tile
    End Function

    Private Shared Sub Animate(sb As Storyboard, tile As Border, path As String, fromValue As Double, toValue As Double)
        Dim a = Animation.CreateDoubleAnimation(fromValue, toValue, AnimationTicks)
        Storyboard.SetTarget(a, tile)
        Storyboard.SetTargetProperty(a, Animation.CreatePropertyPath(path))
        sb.Children.Add(a)
    End Sub
End Class
End Namespace
