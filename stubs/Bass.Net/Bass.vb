' Stand-in for Bass.Net, the .NET wrapper of the BASS audio library (a native DLL that drives the
' sound card), which is not served here. This plain stand-in answers as BASS does on a machine with
' no audio device: neither playback nor recording can start, no stream or recording handle is ever
' made (0), calls on a handle fail (False, -1, or "stopped") and BASS_ErrorGetCode tells why. No
' sound is made up.
Namespace Un4seen.Bass
    ''' <summary>Why the last call on this thread failed (BASS_OK when it did not).</summary>
    Public Enum BASSError
        BASS_OK = 0
        ''' <summary>The handle is not a channel (none can exist here).</summary>
        BASS_ERROR_HANDLE = 5
        ''' <summary>There is no such device: the machine has no audio device.</summary>
        BASS_ERROR_DEVICE = 23
    End Enum

    <Flags>
    Public Enum BASSInit
        BASS_DEVICE_DEFAULT = 0
    End Enum

    <Flags>
    Public Enum BASSFlag
        BASS_DEFAULT = 0
        BASS_SAMPLE_FLOAT = &H100
        BASS_RECORD_PAUSE = &H8000
        BASS_STREAM_PRESCAN = &H20000
        BASS_STREAM_DECODE = &H200000
    End Enum

    Public Enum BASSMode
        BASS_POS_BYTES = 0
    End Enum

    <Flags>
    Public Enum BASSLevel
        ''' <summary>The level of each channel (no mono mix, no RMS).</summary>
        BASS_LEVEL_ALL = 0
    End Enum

    Public Enum BASSActive
        BASS_ACTIVE_STOPPED = 0
        BASS_ACTIVE_PLAYING = 1
    End Enum

    ''' <summary>Passed as the length to BASS_ChannelGetData to ask for FFT magnitudes instead of samples.</summary>
    Public Enum BASSData
        ''' <summary>A 2048-sample FFT: 1024 magnitudes.</summary>
        BASS_DATA_FFT2048 = &H80000003
    End Enum

    ''' <summary>Called with each block of recorded sound; returning False stops the recording.</summary>
    Public Delegate Function RECORDPROC(handle As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Boolean

    ''' <summary>Called with each block of a stream downloaded from a URL.</summary>
    Public Delegate Sub DOWNLOADPROC(buffer As IntPtr, length As Integer, user As IntPtr)

    ''' <summary>What BASS_ChannelGetInfo fills in.</summary>
    Public Class BASS_CHANNELINFO
        ''' <summary>Sample rate in Hz.</summary>
        Public freq As Integer
    End Class

    Public NotInheritable Class Bass
        <ThreadStatic> Private Shared _lastError As BASSError

        Friend Shared Sub SetError(code As BASSError)
            _lastError = code
        End Sub

        Public Shared Function BASS_ErrorGetCode() As BASSError
            Return _lastError
        End Function

        ''' <summary>Opens the output device (-1: the default) for playback; False when there is none.</summary>
        Public Shared Function BASS_Init(device As Integer, freq As Integer, flags As BASSInit, win As IntPtr) As Boolean
            SetError(BASSError.BASS_ERROR_DEVICE)
            Return False
        End Function

        Public Shared Function BASS_Free() As Boolean
            SetError(BASSError.BASS_ERROR_DEVICE)
            Return False
        End Function

        Public Shared Function BASS_RecordInit(device As Integer) As Boolean
            SetError(BASSError.BASS_ERROR_DEVICE)
            Return False
        End Function

        Public Shared Function BASS_RecordStart(freq As Integer, chans As Integer, flags As BASSFlag, proc As RECORDPROC, user As IntPtr) As Integer
            SetError(BASSError.BASS_ERROR_DEVICE)
            Return 0
        End Function

        Public Shared Function BASS_RecordFree() As Boolean
            SetError(BASSError.BASS_ERROR_DEVICE)
            Return False
        End Function

        Public Shared Function BASS_StreamCreateFile(file As String, offset As Long, length As Long, flags As BASSFlag) As Integer
            SetError(BASSError.BASS_ERROR_DEVICE)
            Return 0
        End Function

        ''' <summary>A stream played as it downloads from url; 0 on error.</summary>
        Public Shared Function BASS_StreamCreateURL(url As String, offset As Integer, flags As BASSFlag, proc As DOWNLOADPROC, user As IntPtr) As Integer
            SetError(BASSError.BASS_ERROR_DEVICE)
            Return 0
        End Function

        Public Shared Function BASS_StreamFree(handle As Integer) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function

        Public Shared Function BASS_ChannelGetInfo(handle As Integer, info As BASS_CHANNELINFO) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function

        Public Shared Function BASS_ChannelPlay(handle As Integer, restart As Boolean) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function

        Public Shared Function BASS_ChannelPause(handle As Integer) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function

        Public Shared Function BASS_ChannelStop(handle As Integer) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function

        Public Shared Function BASS_ChannelIsActive(handle As Integer) As BASSActive
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return BASSActive.BASS_ACTIVE_STOPPED
        End Function

        ''' <summary>The length in bytes, or -1 on error.</summary>
        Public Shared Function BASS_ChannelGetLength(handle As Integer, mode As BASSMode) As Long
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return -1
        End Function

        ''' <summary>The position in bytes, or -1 on error.</summary>
        Public Shared Function BASS_ChannelGetPosition(handle As Integer) As Long
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return -1
        End Function

        Public Shared Function BASS_ChannelSetPosition(handle As Integer, pos As Long) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function

        ''' <summary>Seconds as a byte count of the channel's format, or -1 on error.</summary>
        Public Shared Function BASS_ChannelSeconds2Bytes(handle As Integer, pos As Double) As Long
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return -1
        End Function

        ''' <summary>A byte count as seconds, or a negative value on error.</summary>
        Public Shared Function BASS_ChannelBytes2Seconds(handle As Integer, pos As Long) As Double
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return -1
        End Function

        ''' <summary>Fills buffer with samples or (for a BASSData length) FFT data; returns the byte count, or -1 on error.</summary>
        Public Shared Function BASS_ChannelGetData(handle As Integer, buffer As Single(), length As Integer) As Integer
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return -1
        End Function

        ''' <summary>Fills levels with each channel's peak level over length seconds; False on error (levels untouched).</summary>
        Public Shared Function BASS_ChannelGetLevel(handle As Integer, levels As Single(), length As Single, flags As BASSLevel) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function

        Public Shared Function BASS_ChannelRemoveSync(handle As Integer, sync As Integer) As Boolean
            SetError(BASSError.BASS_ERROR_HANDLE)
            Return False
        End Function
    End Class

    Public NotInheritable Class Utils
        ''' <summary>
        ''' The FFT bin nearest to frequency (Hz), for an FFT of length samples taken at samplerate:
        ''' bin k is centred on k × samplerate / length. Kept within 0 to length / 2; 0 when the rate
        ''' or length is unknown (0).
        ''' </summary>
        Public Shared Function FFTFrequency2Index(frequency As Integer, length As Integer, samplerate As Integer) As Integer
            If samplerate <= 0 OrElse length <= 0 Then Return 0
            Dim index = CInt(Math.Round(CDbl(frequency) * length / samplerate))
            Return Math.Max(0, Math.Min(index, length \ 2))
        End Function
    End Class
End Namespace
