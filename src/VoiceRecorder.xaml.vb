' Records the microphone with BASS into an Ogg file while feeding a live spectrum analyzer through
' ISpectrumPlayer. When recording stops, the control switches to a waveform timeline that plays
' the file through a BassEngine. OnInitialized must run first: it creates the engine and registers
' the analyzer. Activate then loads the Ogg add-on once, picks the output path and starts
' recording. StopRecord frees the recording and opens the file for playback, and Close resets the
' views for the next Activate. The File path and the recording handle are shared by all these
' steps.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Enc
Imports Un4seen.Bass.AddOn.EncOgg
Imports WPFSoundVisualizationLib

Public NotInheritable Class VoiceRecorder
    Implements ISpectrumPlayer

    ''' <summary>
    ''' Output path of the Ogg encoder. It is chosen once on the first Activate and reused by every
    ''' later recording.
    ''' </summary>
    Public File As String

    Private _isPlaying As Boolean

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Passed as the length to BASS_ChannelGetData to request FFT data; its size must agree with
    ''' fftDataSize.
    ''' </summary>
    Private Const FftDataFlag As Integer = BASSData.BASS_DATA_FFT2048

    Public Property IsPlaying As Boolean Implements ISoundPlayer.IsPlaying
        Get
            Return _isPlaying
        End Get
        Set(value As Boolean)
            Dim oldValue = _isPlaying
            _isPlaying = value
            ' PropertyChanged is raised only when the value actually changes.
            If oldValue <> _isPlaying Then NotifyPropertyChanged("IsPlaying")
        End Set
    End Property

    Private _playStream As Integer

    Private fftDataSize As Integer = 2048

    ''' <summary>
    ''' Holds the BASS FFT flag rather than a count; it is passed as the length to
    ''' BASS_ChannelGetData.
    ''' </summary>
    Private maxFFT As Integer = FftDataFlag
    Private sampleFrequency As Integer = 44100

    Private _timerPlayer1 As Windows.Threading.DispatcherTimer
    Private _recHandle As Integer
    ''' <summary>
    ''' Keeps the callback delegate referenced so it is not collected while native BASS still calls
    ''' it.
    ''' </summary>
    Private _myRecProc As RECORDPROC

    Public Sub StartRecord()

        ' The timer and its Tick handler are created only once, so repeated recordings do not
        ' attach duplicate handlers.
        If _timerPlayer1 Is Nothing Then
            _timerPlayer1 = New Windows.Threading.DispatcherTimer With {
                .Interval = New TimeSpan(0, 0, 0, 0, 16)
            }
            AddHandler _timerPlayer1.Tick, AddressOf TimerPlayer1_tick
        End If

        Bass.BASS_RecordInit(-1)
        _timerPlayer1.Start()
        _myRecProc = AddressOf MyRecording
        ' Recording starts paused, at 44100 Hz in stereo on the default device (-1 above);
        ' BASS_ChannelPlay below starts it.
        _recHandle = Bass.BASS_RecordStart(44100, 2, BASSFlag.BASS_RECORD_PAUSE, _myRecProc, IntPtr.Zero)

        Dim errorCode = Bass.BASS_ErrorGetCode()
        Bass.BASS_ChannelPlay(_recHandle, False)
        IsPlaying = True
        ' The encoder writes the recording channel to File. AUTOFREE ends the encoder together
        ' with the channel, so BASS_RecordFree finishes the file.
        Dim encodeHandler = BassEnc_Ogg.BASS_Encode_OGG_StartFile(_recHandle, "", BASSEncode.BASS_ENCODE_AUTOFREE Or BASSEncode.BASS_ENCODE_QUEUE, File)
        If encodeHandler = 0 Then
            errorCode = Bass.BASS_ErrorGetCode()
        End If
    End Sub

    Public Sub StopRecord()
        WaveformTimeline1.RegisterSoundPlayer(bassEngine)
        SpectrumAnalyzer1.Visibility = Visibility.Collapsed
        WaveformTimeline1.Visibility = Visibility.Visible
        ' Freeing the recording first ends the encoder, so the file is complete before the engine
        ' opens it.
        Bass.BASS_RecordFree()
        bassEngine.OpenFile(File)
    End Sub

    ''' <summary>
    ''' Returning True tells BASS to keep recording; the encoder, not this callback, consumes the
    ''' audio.
    ''' </summary>
    Private Function MyRecording(handle As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Boolean
        If length > 0 AndAlso buffer <> IntPtr.Zero Then
        End If
        Return True
    End Function

    Private Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)

    End Sub

    Public Sub Activate()
        If Not _init Then
            ' The _init guard loads the Ogg add-on and chooses the output file only on the first
            ' call.
            Dim loadStatus = BassEnc_Ogg.LoadMe()
            _init = True
            File = Path.GetTempFileName()
            ' Debug builds write to test.ogg in Documents instead of a temp file.
            If MicroVKConst.IsDebug Then File = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "test.ogg")
        End If
        Visibility = Visibility.Visible
        ' Each call starts a fresh recording, including calls after Close.
        Call StartRecord()
    End Sub

    Private bassEngine As Sample_BASS.BassEngine

    Private Sub PlayRecord()
        bassEngine.Play()
    End Sub

    Private Sub StopPlay()
        bassEngine.Stop()
    End Sub

    Private _init As Boolean

    Private repeatSyncId As Integer

    Private Sub ClearRepeatRange()
        ' Resetting the id to 0 makes a second call do nothing.
        If repeatSyncId <> 0 Then
            Bass.BASS_ChannelRemoveSync(_playStream, repeatSyncId)
            repeatSyncId = 0
        End If
    End Sub

    Private Sub NotifyPropertyChanged(info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    Private Sub TimerPlayer1_tick(sender As Object, e As EventArgs)
    End Sub

    Public Function GetFFTData(fftDataBuffer As Single()) As Boolean Implements ISpectrumPlayer.GetFFTData
        ' FFT data is read from the recording channel, so the analyzer shows live input. A BASS
        ' result of 0 or -1 gives False.
        If Bass.BASS_ChannelGetData(_recHandle, fftDataBuffer, maxFFT) <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function GetFFTFrequencyIndex(frequency As Integer) As Integer Implements ISpectrumPlayer.GetFFTFrequencyIndex
        ' Index mapping depends on fftDataSize and sampleFrequency matching the FFT size and
        ' record rate.
        Return Utils.FFTFrequency2Index(frequency, fftDataSize, sampleFrequency)
    End Function

    Private Sub StopAndPlayCheckBox_OnClick(sender As Object, e As RoutedEventArgs)
        ' IsChecked is nullable, and Nothing counts as unchecked here. Checking stops playback and
        ' recording; unchecking plays the recorded file.
        If StopAndPlayCheckBox.IsChecked Then
            StopPlay()
            StopRecord()
        Else
            PlayRecord()
        End If
    End Sub

    ''' <summary>Ends recording and playback and hides the recorder, ready for the next Activate.</summary>
    Public Sub Close()
        StopPlay()
        Bass.BASS_RecordFree()
        ' Setting IsChecked in code does not raise Click, so this does not start playback.
        StopAndPlayCheckBox.IsChecked = False
        SpectrumAnalyzer1.Visibility = Visibility.Visible
        WaveformTimeline1.Visibility = Visibility.Collapsed
        Visibility = Visibility.Collapsed
    End Sub

    Private Sub CancelButton_OnClick(sender As Object, e As RoutedEventArgs)
        Close()
    End Sub

    Private Sub VoiceRecorder_OnInitialized(sender As Object, e As EventArgs)
        ' Runs before any playback method needs the engine; the analyzer pulls its FFT data from
        ' this control.
        bassEngine = Sample_BASS.BassEngine.Init(Application.Current)
        SpectrumAnalyzer1.RegisterSoundPlayer(Me)
    End Sub

End Class
