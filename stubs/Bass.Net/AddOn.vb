' Stand-in for the add-on parts of Bass.Net (BASS_FX effects, BASSenc encoding, BASSenc_OGG), whose
' native DLLs are not served here. The effect settings are plain records; the Ogg encoder cannot
' be loaded and starts on no channel, as no channel handle can exist without an audio device.
Namespace Un4seen.Bass.AddOn.Fx
    ''' <summary>Which channels an effect applies to.</summary>
    <Flags>
    Public Enum BASSFXChan
        BASS_BFX_CHANALL = -1
    End Enum

    Public Class BASS_BFX_ECHO4
        Public lChannel As BASSFXChan
    End Class

    Public Class BASS_BFX_DISTORTION
        Public lChannel As BASSFXChan
    End Class

    Public Class BASS_BFX_ROTATE
        Public lChannel As BASSFXChan
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Enc
    <Flags>
    Public Enum BASSEncode
        ''' <summary>Queue data for the encoder instead of feeding it while the channel plays.</summary>
        BASS_ENCODE_QUEUE = &H200
        ''' <summary>End the encoder when its channel is freed.</summary>
        BASS_ENCODE_AUTOFREE = &H40000
    End Enum
End Namespace

Namespace Un4seen.Bass.AddOn.EncOgg
    Public NotInheritable Class BassEnc_Ogg
        ''' <summary>Loads the native encoder DLL; False, as it is not here.</summary>
        Public Shared Function LoadMe() As Boolean
            Return False
        End Function

        ''' <summary>Starts encoding channel handle into an Ogg file; the encoder handle, or 0 on error.</summary>
        Public Shared Function BASS_Encode_OGG_StartFile(handle As Integer, options As String, flags As Enc.BASSEncode, filename As String) As Integer
            Bass.SetError(BASSError.BASS_ERROR_HANDLE)
            Return 0
        End Function
    End Class
End Namespace
