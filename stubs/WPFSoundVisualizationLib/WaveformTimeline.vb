' Stand-in for WPFSoundVisualizationLib's waveform control, which is not served here: a plain
' drawing of the registered player's peak overview, selection and play position.
Imports System.ComponentModel
Imports System.Windows.Input
Imports System.Windows.Threading

Namespace WPFSoundVisualizationLib
    ''' <summary>
    ''' Draws the player's WaveformData as two lines in Foreground, the left channel's peaks above
    ''' the middle and the right channel's below; shades the selection and marks the play position
    ''' with a line. Redrawn on each PropertyChanged of the player, and ten times a second while it
    ''' IsPlaying so the position line moves. A click moves the play position there.
    ''' </summary>
    Public Class WaveformTimeline
        Inherits Control

        Private Shared ReadOnly SelectionBrush As Brush = Frozen(New SolidColorBrush(Color.FromArgb(64, 0, 120, 215)))
        Private Shared ReadOnly PositionPen As Pen = Frozen(New Pen(Brushes.Red, 1))

        Private ReadOnly _timer As New DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(100)}
        Private _player As IWaveformPlayer

        Public Sub New()
            AddHandler _timer.Tick, Sub(s, e) Redraw()
            AddHandler Loaded, Sub(s, e) Redraw()
            AddHandler Unloaded, Sub(s, e) _timer.Stop()
        End Sub

        ''' <summary>Follows soundPlayer from now on, letting go of any earlier one.</summary>
        Public Sub RegisterSoundPlayer(soundPlayer As IWaveformPlayer)
            If _player IsNot Nothing Then RemoveHandler _player.PropertyChanged, AddressOf OnPlayerPropertyChanged
            _player = soundPlayer
            If _player IsNot Nothing Then AddHandler _player.PropertyChanged, AddressOf OnPlayerPropertyChanged
            Redraw()
        End Sub

        Private Sub OnPlayerPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            Dispatcher.BeginInvoke(New Action(AddressOf Redraw))
        End Sub

        Private Sub Redraw()
            If _player IsNot Nothing AndAlso _player.IsPlaying AndAlso IsLoaded Then _timer.Start() Else _timer.Stop()
            InvalidateVisual()
        End Sub

        Protected Overrides Sub OnMouseLeftButtonDown(e As MouseButtonEventArgs)
            MyBase.OnMouseLeftButtonDown(e)
            If _player Is Nothing OrElse _player.ChannelLength <= 0 OrElse ActualWidth <= 0 Then Return
            _player.ChannelPosition = e.GetPosition(Me).X / ActualWidth * _player.ChannelLength
            InvalidateVisual()
        End Sub

        Protected Overrides Sub OnRender(drawingContext As DrawingContext)
            Dim width = ActualWidth, height = ActualHeight, middle = height / 2
            drawingContext.DrawRectangle(If(Background, Brushes.Transparent), Nothing, New Rect(RenderSize))
            If _player Is Nothing Then Return
            Dim length = _player.ChannelLength
            If length > 0 Then
                Dim first = _player.SelectionBegin.TotalSeconds / length * width
                Dim last = _player.SelectionEnd.TotalSeconds / length * width
                If last > first Then drawingContext.DrawRectangle(SelectionBrush, Nothing, New Rect(first, 0, last - first, height))
            End If
            Dim data = _player.WaveformData
            Dim points = If(data Is Nothing, 0, data.Length \ 2)
            If points >= 2 Then
                Dim lines As New StreamGeometry()
                Using context = lines.Open()
                    For channel = 0 To 1
                        Dim direction = If(channel = 0, -1, 1)
                        For p = 0 To points - 1
                            Dim level = Math.Max(0, Math.Min(1, data(p * 2 + channel)))
                            Dim point As New Point(p * width / (points - 1), middle + direction * level * middle)
                            If p = 0 Then context.BeginFigure(point, False, False) Else context.LineTo(point, True, False)
                        Next
                    Next
                End Using
                lines.Freeze()
                drawingContext.DrawGeometry(Nothing, New Pen(Foreground, 1), lines)
            End If
            If length > 0 Then
                Dim x = Math.Max(0, Math.Min(1, _player.ChannelPosition / length)) * width
                drawingContext.DrawLine(PositionPen, New Point(x, 0), New Point(x, height))
            End If
        End Sub

        Private Shared Function Frozen(Of T As Freezable)(value As T) As T
            value.Freeze()
            Return value
        End Function
    End Class
End Namespace
