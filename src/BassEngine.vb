' Wraps a BASS channel handle so that WPF sound-visualization controls can play it, seek in it,
' read its spectrum and show a peak overview of it. Open swaps in a new handle and refreshes the
' sample rate used for FFT bin mapping. OpenFile then starts a background worker that decodes the
' same file a second time, measures levels for each 20 ms slice and sends the compressed maxima to
' WaveformData on the UI dispatcher. Listeners learn of changes through PropertyChanged, which the
' play-state methods, Open and the WaveformData setter raise. Init opens the output device at most
' once per process and returns an engine whose handle is 0.
Imports System.ComponentModel
Imports Un4seen.Bass
Imports WPFSoundVisualizationLib

Namespace Sample_BASS
Public Class BassEngine
    Implements IWaveformPlayer, ISpectrumPlayer

    ''' <summary>
    ''' BASS channel handle that playback, seeking, level and FFT calls act on. Init passes 0, and
    ''' OpenFile treats 0 as having no stream.
    ''' </summary>
    Private stream As Integer
    Private ReadOnly _maxFft As Integer
    Private Const FftDataSize As Integer = 2048
    ''' <summary>
    ''' Replaced by the channel's own rate whenever a stream is opened; GetFFTFrequencyIndex maps
    ''' frequencies to bins with it.
    ''' </summary>
    Private _sampleFrequency As Integer = 44100

    Private _waveformGenerateWorker As BackgroundWorker
    ''' <summary>
    ''' Raw left/right level pairs for each 20 ms slice, stored on the UI thread when a generation
    ''' run ends, including a cancelled one.
    ''' </summary>
    Private _fullLevelData As Single()
    Private Const WaveformCompressedPointCount As Integer = 2000
    ''' <summary>
    ''' Path that the completion handler decodes once a cancelled run has finished.
    ''' </summary>
    Private _pendingWaveformPath As String
    Private _Path As String
    Private _waveformData As Single()
    Private repeatStart As TimeSpan
    Private inRepeatSet As Boolean

    ''' <summary>
    ''' Wraps an existing handle without starting an overview.
    ''' </summary>
    Public Sub New(stream As Integer)
        Me.stream = stream
        ' For FFT2048, BASS returns 1024 magnitudes, the lower half of the 2048-point
        ' transform that FftDataSize describes.
        _maxFft = CInt(BASSData.BASS_DATA_FFT2048)
        Dim info As New BASS_CHANNELINFO()
        Bass.BASS_ChannelGetInfo(stream, info)
        _sampleFrequency = info.freq
    End Sub

    Public Sub New(stream As Integer, path As String)
        _Path = path
        Me.stream = stream
        _maxFft = CInt(BASSData.BASS_DATA_FFT2048)
        Dim info As New BASS_CHANNELINFO()
        Bass.BASS_ChannelGetInfo(stream, info)
        _sampleFrequency = info.freq
        ' Starts overview generation for the given path at once.
        DrawWaveForm()
    End Sub

    ''' <summary>
    ''' Shared by all engines, so once initialisation succeeds it is never repeated; a failed
    ''' attempt is tried again on the next Init.
    ''' </summary>
    Private Shared _deviceReady As Boolean

    ''' <summary>
    ''' Opens the default output device, once it can be opened, and frees it when app exits. The
    ''' engine comes back even with no device; it then plays nothing.
    ''' </summary>
    Public Shared Function Init(app As Application) As BassEngine
        If Not _deviceReady Then
            ' Device -1 selects the default output device.
            _deviceReady = Bass.BASS_Init(-1, 44100, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero)
            ' The exit handler is attached only after a successful init, and because of the guard
            ' above it is attached once.
            If _deviceReady Then FreeOnExit(app)
        End If
        Return New BassEngine(0)
    End Function

    Private Shared Sub FreeOnExit(app As Application)
        AddHandler app.Exit, Sub(sender, e) Bass.BASS_Free()
    End Sub

    ''' <summary>Plays the file from now on (stopped until Play) and draws its peak overview.</summary>
    Public Sub OpenFile(path As String)
        Open(Bass.BASS_StreamCreateFile(path, 0L, 0L, BASSFlag.BASS_DEFAULT))
        ' Must be set before DrawWaveForm, which reads _Path to decode the file separately from
        ' playback.
        _Path = path
        ' A failed create leaves stream at 0, so no overview is attempted.
        If stream <> 0 Then DrawWaveForm()
    End Sub

    ''' <summary>Plays a track streamed from url from now on (stopped until Play); it has no overview.</summary>
    Public Sub OpenUrl(url As String)
        Open(Bass.BASS_StreamCreateURL(url, 0, BASSFlag.BASS_DEFAULT, Nothing, IntPtr.Zero))
    End Sub

    Private Sub Open(handle As Integer)
        ' The old stream is stopped before its handle is freed and replaced; Stop also raises the
        ' IsPlaying change.
        [Stop]()
        Bass.BASS_StreamFree(stream)
        stream = handle
        Dim info As New BASS_CHANNELINFO()
        Bass.BASS_ChannelGetInfo(stream, info)
        _sampleFrequency = info.freq
        ' Listeners re-read the duration of the new stream.
        NotifyPropertyChanged("ChannelLength")
    End Sub

    Public Sub Play()
        ' False resumes from the current position instead of restarting from the beginning.
        Bass.BASS_ChannelPlay(stream, False)
        NotifyPropertyChanged("IsPlaying")
    End Sub

    Public Sub Pause()
        Bass.BASS_ChannelPause(stream)
        NotifyPropertyChanged("IsPlaying")
    End Sub

    ''' <summary>Stops and goes back to the start.</summary>
    Public Sub [Stop]()
        Bass.BASS_ChannelStop(stream)
        Bass.BASS_ChannelSetPosition(stream, 0L)
        NotifyPropertyChanged("IsPlaying")
    End Sub

    Public Sub DrawWaveForm()
        If _waveformGenerateWorker Is Nothing Then
            _waveformGenerateWorker = New BackgroundWorker()
            AddHandler _waveformGenerateWorker.DoWork, AddressOf waveformGenerateWorker_DoWork
            AddHandler _waveformGenerateWorker.RunWorkerCompleted, AddressOf waveformGenerateWorker_RunWorkerCompleted
        End If
        ' CancelAsync needs this flag to be set before it is called.
        _waveformGenerateWorker.WorkerSupportsCancellation = True
        ' A running generation is only asked to cancel here, and its completion starts the
        ' path now open. A new run starts on this call only if the worker is already idle.
        If _waveformGenerateWorker.IsBusy Then
            ' Saved so that the completion handler can start this path after the current run
            ' stops.
            _pendingWaveformPath = _Path
            _waveformGenerateWorker.CancelAsync()
        End If
        If Not _waveformGenerateWorker.IsBusy Then
            _waveformGenerateWorker.RunWorkerAsync(
                New WaveformGenerationParams(WaveformCompressedPointCount, _Path))
        End If
    End Sub

    Private Sub waveformGenerateWorker_RunWorkerCompleted(sender As Object,
        e As RunWorkerCompletedEventArgs)
        ' Only a cancelled run leads to a follow-up run; a run that finishes normally leaves the
        ' pending path unused.
        If e.Cancelled Then
            If Not _waveformGenerateWorker.IsBusy Then
                _waveformGenerateWorker.RunWorkerAsync(
                    New WaveformGenerationParams(WaveformCompressedPointCount, _pendingWaveformPath))
            End If
        End If
    End Sub

    Private Sub waveformGenerateWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        Dim waveformParams As WaveformGenerationParams = TryCast(e.Argument, WaveformGenerationParams)
        Dim decodeStream As Integer = Bass.BASS_StreamCreateFile(waveformParams.Path, 0L, 0L, BASSFlag.BASS_STREAM_DECODE Or BASSFlag.BASS_STREAM_PRESCAN Or BASSFlag.BASS_SAMPLE_FLOAT)
        ' Bytes in one 20 ms slice, which is the same window that GetLevel reads below, so each
        ' loop step uses one slice. For a 44100 Hz stereo float stream this is 882 frames × 2
        ' channels × 4 bytes = 7056.
        Dim bytesPerPoint As Integer = CInt(Bass.BASS_ChannelSeconds2Bytes(decodeStream, 0.02))
        Dim length As Long = Bass.BASS_ChannelGetLength(decodeStream, BASSMode.BASS_POS_BYTES)
        ' Example: a three-minute track of that kind has 63,504,000 bytes, giving 9000 slices and
        ' 18000 level entries.
        Dim pointCount As Integer = CInt(length / bytesPerPoint)
        Dim waveformLength As Integer = pointCount * 2
        Dim fullLevelData(waveformLength - 1) As Single
        Dim levelData(1) As Single
        ' Short files get one compressed point per slice rather than more points than there are
        ' slices.
        Dim compressedPointCount As Integer = Math.Min(waveformParams.Points, pointCount)
        Dim compressedWaveformDataLength As Integer = compressedPointCount * 2
        Dim waveformCompressedPoints(compressedWaveformDataLength - 1) As Single
        Dim waveMaxPointIndexes As New List(Of Integer)()
        ' Upper boundaries, as indexes into fullLevelData, for each compressed point. With 18000
        ' entries and 2000 points they are 9, 18, … 18000.
        For i As Integer = 1 To compressedPointCount
            waveMaxPointIndexes.Add(
                CInt(Math.Round(waveformLength * (i / compressedPointCount), 0)))
        Next
        ' MinValue lets the first level of each group replace it.
        Dim maxLeftLevel As Single = Single.MinValue
        Dim maxRightLevel As Single = Single.MinValue
        Dim currentPointIndex As Integer = 0
        For i As Integer = 0 To waveformLength - 1 Step 2
            ' Each call decodes the next 0.02 s and writes the left level to levelData(0) and the
            ' right level to levelData(1).
            Bass.BASS_ChannelGetLevel(decodeStream, levelData, 0.02F, BASSLevel.BASS_LEVEL_ALL)
            fullLevelData(i) = levelData(0)
            fullLevelData(i + 1) = levelData(1)
            If levelData(0) > maxLeftLevel Then
                maxLeftLevel = levelData(0)
            End If
            If levelData(1) > maxRightLevel Then
                maxRightLevel = levelData(1)
            End If
            ' i + 2 is the index of the next pair. Once it reaches the boundary, the running
            ' maxima become one compressed point. With boundary 9, the first point closes at i = 8
            ' and covers five slices.
            If i + 2 >= waveMaxPointIndexes(currentPointIndex) Then
                waveformCompressedPoints(currentPointIndex * 2) = maxLeftLevel
                waveformCompressedPoints(currentPointIndex * 2 + 1) = maxRightLevel
                maxLeftLevel = Single.MinValue
                maxRightLevel = Single.MinValue
                currentPointIndex += 1
            End If

            ' i grows by 2, so a partial snapshot is published every 1500 slices (30 s of audio),
            ' starting at i = 0. The clone keeps the UI thread away from the array this loop is
            ' still writing.
            If i Mod 3000 = 0 Then
                Dim clonedData As Single() = CType(waveformCompressedPoints.Clone(), Single())
                OtherApi.MyWindow1.Dispatcher.BeginInvoke(Sub() WaveformData = clonedData)
            End If
            ' Checked on every slice, so a cancel takes effect within one step.
            If _waveformGenerateWorker.CancellationPending Then
                e.Cancel = True
                Exit For
            End If
        Next
        ' Runs after a cancel too, so the partial overview of the abandoned file is published
        ' before the pending run starts.
        Dim finalClonedData As Single() = CType(waveformCompressedPoints.Clone(), Single())
        OtherApi.MyWindow1.Dispatcher.BeginInvoke(Sub()
                                                      _fullLevelData = fullLevelData
                                                      WaveformData = finalClonedData
                                                  End Sub)
        ' The decode stream is separate from the playback stream, so generation never moves the
        ' playback position.
        Bass.BASS_StreamFree(decodeStream)
    End Sub

    'IWaveformPlayer
    Public ReadOnly Property IsPlaying As Boolean Implements ISoundPlayer.IsPlaying
        Get
            ' Paused, stalled and stopped channels all report False.
            Return Bass.BASS_ChannelIsActive(stream) = BASSActive.BASS_ACTIVE_PLAYING
        End Get
    End Property

    Public Property ChannelPosition As Double Implements IWaveformPlayer.ChannelPosition
        Get
            Return Bass.BASS_ChannelBytes2Seconds(stream, Bass.BASS_ChannelGetPosition(stream))
        End Get
        Set(Value As Double)
            ' Keeps the seek target within [0, ChannelLength] seconds.
            Dim val As Double = MyExtension.Clamp(Value, 0.0, ChannelLength)
            Bass.BASS_ChannelSetPosition(stream, Bass.BASS_ChannelSeconds2Bytes(stream, val))
        End Set
    End Property

    Public ReadOnly Property ChannelLength As Double Implements IWaveformPlayer.ChannelLength
        Get
            Return Bass.BASS_ChannelBytes2Seconds(stream, Bass.BASS_ChannelGetLength(stream, BASSMode.BASS_POS_BYTES))
        End Get
    End Property

    Public Property WaveformData As Single() Implements IWaveformPlayer.WaveformData
        Get
            Return _waveformData
        End Get
        Set(Value As Single())
            Dim oldValue As Single() = _waveformData
            _waveformData = Value
            ' Arrays compare by reference, and every publish passes a fresh clone, so each
            ' snapshot raises a notification even when its contents are unchanged.
            If Not _waveformData.Equals(oldValue) Then
                NotifyPropertyChanged("WaveformData")
            End If
        End Set
    End Property

    Private Sub NotifyPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    Public Property SelectionBegin As TimeSpan Implements IWaveformPlayer.SelectionBegin

    Public Property SelectionEnd As TimeSpan Implements IWaveformPlayer.SelectionEnd
    'Methods
    Public Function GetFFTData(fftDataBuffer As Single()) As Boolean Implements ISpectrumPlayer.GetFFTData
        ' Passing the FFT flag as the length requests spectrum data instead of samples; a positive
        ' return means data was written.
        Return Bass.BASS_ChannelGetData(stream, fftDataBuffer, _maxFft) > 0
    End Function

    Public Function GetFFTFrequencyIndex(frequency As Integer) As Integer Implements ISpectrumPlayer.GetFFTFrequencyIndex
        ' Example: 1000 Hz at 44100 Hz with 2048 points gives 1000 × 2048 / 44100 ≈ 46.4, which is
        ' about bin 46.
        Return Utils.FFTFrequency2Index(frequency, FftDataSize, _sampleFrequency)
    End Function

    'Private class
    Private Class WaveformGenerationParams
        ''' <summary>
        ''' Passed to DoWork as its argument, so a run keeps the point count and path it started
        ''' with even if _Path changes during the run.
        ''' </summary>
        Private m_Points As Integer
        Private m_Path As String

        Public Sub New(points As Integer, path As String)
            Me.Points = points
            Me.Path = path
        End Sub

        Public Property Points As Integer
            Get
                Return m_Points
            End Get
            Protected Set(value As Integer)
                m_Points = value
            End Set
        End Property

        Public Property Path As String
            Get
                Return m_Path
            End Get
            Set(value As String)
                m_Path = value
            End Set
        End Property
    End Class

    ' INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
End Namespace
