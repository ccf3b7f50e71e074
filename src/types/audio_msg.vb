' Plain data holder extending ExtAudio with a duration, an integer waveform array and two link
' strings.
Imports Newtonsoft.Json
Namespace types
Public Class audio_msg
    Inherits ExtAudio
#Region "Structure"

    Public Property duration As Integer
    Public Property waveform As Integer()
    Public Property link_ogg As String
    Public Property link_mp3 As String
#End Region
End Class
End Namespace
