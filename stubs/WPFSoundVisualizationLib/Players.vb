' Stand-in for WPFSoundVisualizationLib (sound visualization controls), which is not served here:
' the player contracts the program implements, written from its implementations.
Imports System.ComponentModel

Namespace WPFSoundVisualizationLib
    ''' <summary>A player the controls follow; it raises PropertyChanged when IsPlaying changes.</summary>
    Public Interface ISoundPlayer
        Inherits INotifyPropertyChanged

        ReadOnly Property IsPlaying As Boolean
    End Interface

    ''' <summary>A player with a position and a peak overview, for WaveformTimeline.</summary>
    Public Interface IWaveformPlayer
        Inherits ISoundPlayer

        ''' <summary>The play position in seconds.</summary>
        Property ChannelPosition As Double
        ''' <summary>The length in seconds (0 or less when unknown).</summary>
        ReadOnly Property ChannelLength As Double
        ''' <summary>Peak levels (0 to 1) as left/right pairs, evenly spread over the length.</summary>
        Property WaveformData As Single()
        Property SelectionBegin As TimeSpan
        Property SelectionEnd As TimeSpan
    End Interface

    ''' <summary>A player that hands out FFT magnitudes, for SpectrumAnalyzer.</summary>
    Public Interface ISpectrumPlayer
        Inherits ISoundPlayer

        ''' <summary>Fills fftDataBuffer with the current FFT magnitudes; False when there are none.</summary>
        Function GetFFTData(fftDataBuffer As Single()) As Boolean
        ''' <summary>The index in that buffer of the bin holding frequency (Hz).</summary>
        Function GetFFTFrequencyIndex(frequency As Integer) As Integer
    End Interface
End Namespace
