Imports System.Speech.Synthesis

''' <summary>
''' Reads texts aloud through the system's speech synthesizer, in the voice chosen on the voice
''' settings page (My.Settings.Voice).
''' </summary>
Public Module Speak
    Public SpeechSynthesizer1 As SpeechSynthesizer

    ''' <summary>Creates the synthesizer once; it speaks through the default audio device.</summary>
    Public Sub Init()
        If SpeechSynthesizer1 Is Nothing Then SpeechSynthesizer1 = New SpeechSynthesizer()
    End Sub

    ''' <summary>
    ''' Speaks the text without waiting for it to end, cutting short what is still being spoken. A
    ''' saved voice that is no longer installed or enabled leaves the current voice.
    ''' </summary>
    Public Sub Say(text As String)
        Init()
        Dim voice = SpeechSynthesizer1.GetInstalledVoices().FirstOrDefault(Function(v) v.Enabled AndAlso v.VoiceInfo.Name = My.Settings.Voice)
        If voice IsNot Nothing Then SpeechSynthesizer1.SelectVoice(voice.VoiceInfo.Name)
        SpeechSynthesizer1.SpeakAsyncCancelAll()
        SpeechSynthesizer1.SpeakAsync(text)
    End Sub
End Module
