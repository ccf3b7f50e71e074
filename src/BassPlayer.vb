Imports FirstFloor.ModernUI.Presentation
Imports MicroVK.ApiTypes

''' <summary>
''' Plays a list of tracks one at a time through a BASS engine (OtherApi.BassPlayer1): the player
''' window and the media keys move through the list, in order with wrap-around or, with shuffle, to
''' a random track.
''' </summary>
Public Class BassPlayer
    Inherits NotifyPropertyChanged

    Private Shared ReadOnly Random As New Random()

    Public ReadOnly Property Tracks As IList(Of audio)
    Public ReadOnly Property Engine As Sample_BASS.BassEngine
    Public Property Index As Integer

    Public Sub New(tracks As IList(Of audio), engine As Sample_BASS.BassEngine)
        Me.Tracks = tracks
        Me.Engine = engine
    End Sub

    Public ReadOnly Property Current As audio
        Get
            Return Tracks(Index)
        End Get
    End Property

    Public Sub PlayPause()
        If Engine.IsPlaying Then Engine.Pause() Else Engine.Play()
    End Sub

    Public Sub [Stop]()
        Engine.Stop()
    End Sub

    Public Sub NextTrack(shuffle As Boolean, play As Boolean)
        Open(If(shuffle, Random.Next(Tracks.Count), (Index + 1) Mod Tracks.Count), play)
    End Sub

    Public Sub PreviousTrack(shuffle As Boolean, play As Boolean)
        Open(If(shuffle, Random.Next(Tracks.Count), (Index + Tracks.Count - 1) Mod Tracks.Count), play)
    End Sub

    ''' <summary>Opens track index, and plays it if play.</summary>
    Public Sub Open(index As Integer, play As Boolean)
        Me.Index = index
        Engine.OpenUrl(Current.url)
        If play Then Engine.Play()
        OnPropertyChanged("Current")
    End Sub
End Class
