' Holds on/off flags for BASS echo, distortion and rotate effects, each paired with a parameter
' structure preset to apply to all channels.
Imports Un4seen.Bass.AddOn.Fx

Namespace OtherLib
Class MyBassSetting
    Public Property IsEcho As Boolean = False
    Public Property IsDistortion As Boolean = False
    Public Property IsRotate As Boolean
    Public Property Echo As New BASS_BFX_ECHO4() With {.lChannel = BASSFXChan.BASS_BFX_CHANALL}
    Public Property Distortion As New BASS_BFX_DISTORTION() With {.lChannel = BASSFXChan.BASS_BFX_CHANALL}
    Public Property Rotate As New BASS_BFX_ROTATE() With {.lChannel = BASSFXChan.BASS_BFX_CHANALL}
End Class
End Namespace
