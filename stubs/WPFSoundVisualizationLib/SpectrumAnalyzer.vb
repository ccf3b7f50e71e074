' Stand-in for WPFSoundVisualizationLib's spectrum control, which is not served here: a plain bar
' spectrum drawn from the registered player's FFT data.
Imports System.ComponentModel
Imports System.Windows.Threading

Namespace WPFSoundVisualizationLib
    ''' <summary>
    ''' While the registered player IsPlaying, asks it for FFT data about 30 times a second and draws
    ''' one bar (in Foreground) per frequency band. The bands split 20 Hz to 20 kHz evenly on a log
    ''' scale; a bar shows the loudest bin of its band, from -60 dB (empty) to 0 dB (full height).
    ''' </summary>
    Public Class SpectrumAnalyzer
        Inherits Control

        Private Const BarCount As Integer = 16
        Private Const MinimumFrequency As Double = 20
        Private Const MaximumFrequency As Double = 20000
        Private Const FloorDecibels As Double = -60

        Private ReadOnly _fft(2047) As Single
        Private ReadOnly _timer As New DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(33)}
        Private _player As ISpectrumPlayer
        Private _levels As Double()

        Public Sub New()
            AddHandler _timer.Tick, AddressOf OnTick
            AddHandler Loaded, Sub(s, e) UpdateTimer()
            AddHandler Unloaded, Sub(s, e) _timer.Stop()
        End Sub

        ''' <summary>Follows soundPlayer from now on, letting go of any earlier one.</summary>
        Public Sub RegisterSoundPlayer(soundPlayer As ISpectrumPlayer)
            If _player IsNot Nothing Then RemoveHandler _player.PropertyChanged, AddressOf OnPlayerPropertyChanged
            _player = soundPlayer
            If _player IsNot Nothing Then AddHandler _player.PropertyChanged, AddressOf OnPlayerPropertyChanged
            UpdateTimer()
        End Sub

        Private Sub OnPlayerPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            If String.IsNullOrEmpty(e.PropertyName) OrElse e.PropertyName = "IsPlaying" Then
                Dispatcher.BeginInvoke(New Action(AddressOf UpdateTimer))
            End If
        End Sub

        Private Sub UpdateTimer()
            If _player IsNot Nothing AndAlso _player.IsPlaying Then
                _timer.Start()
            Else
                _timer.Stop()
                _levels = Nothing
                InvalidateVisual()
            End If
        End Sub

        Private Sub OnTick(sender As Object, e As EventArgs)
            If _player Is Nothing OrElse Not _player.IsPlaying Then
                UpdateTimer()
                Return
            End If
            If Not _player.GetFFTData(_fft) Then
                _levels = Nothing
            Else
                Dim levels(BarCount - 1) As Double
                For bar = 0 To BarCount - 1
                    Dim first = BinOf(BandEdge(bar))
                    Dim last = Math.Max(first, BinOf(BandEdge(bar + 1)) - 1)
                    Dim peak As Single = 0
                    For bin = first To last
                        peak = Math.Max(peak, _fft(bin))
                    Next
                    levels(bar) = If(peak <= 0, 0, Math.Max(0, Math.Min(1, 1 - 20 * Math.Log10(peak) / FloorDecibels)))
                Next
                _levels = levels
            End If
            InvalidateVisual()
        End Sub

        Private Shared Function BandEdge(band As Integer) As Double
            Return MinimumFrequency * Math.Pow(MaximumFrequency / MinimumFrequency, band / BarCount)
        End Function

        Private Function BinOf(frequency As Double) As Integer
            Return Math.Max(0, Math.Min(_fft.Length - 1, _player.GetFFTFrequencyIndex(CInt(frequency))))
        End Function

        Protected Overrides Sub OnRender(drawingContext As DrawingContext)
            drawingContext.DrawRectangle(If(Background, Brushes.Transparent), Nothing, New Rect(RenderSize))
            If _levels Is Nothing Then Return
            Dim width = ActualWidth / _levels.Length
            For bar = 0 To _levels.Length - 1
                Dim height = _levels(bar) * ActualHeight
                drawingContext.DrawRectangle(Foreground, Nothing,
                                             New Rect(bar * width + 1, ActualHeight - height, Math.Max(0, width - 2), height))
            Next
        End Sub
    End Class
End Namespace
