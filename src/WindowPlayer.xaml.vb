Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>
''' The audio player window (My.Windows.WindowPlayer): the current track of OtherApi.BassPlayer1
''' with its position, and buttons that move through the list. Closing it stops the player.
''' </summary>
Public Class WindowPlayer
    Inherits Window

    ''' <summary>
    ''' Plays a random track of the user's audio (audio.get) in the player window; the media keys
    ''' call it while no player is open.
    ''' </summary>
    Public Shared Async Function PlayRandom() As Task
        Dim tracks = (Await ApiClient.CurrentClient.Audio.Get())?.items
        If tracks Is Nothing OrElse tracks.Count = 0 Then Return
        Play(tracks, True)
    End Function

    ''' <summary>
    ''' Plays tracks in the player window, from a random one if shuffle, otherwise from the first;
    ''' the player playing so far stops.
    ''' </summary>
    Public Shared Sub Play(tracks As IList(Of audio), shuffle As Boolean)
        OtherApi.BassPlayer1?.Stop()
        Dim player As New BassPlayer(tracks, Sample_BASS.BassEngine.Init(Application.Current))
        If shuffle Then player.NextTrack(True, True) Else player.Open(0, True)
        OtherApi.BassPlayer1 = player
        Dim window = My.Windows.WindowPlayer
        window.DataContext = player
        window.WaveformTimeline1.RegisterSoundPlayer(player.Engine)
        window.Show()
    End Sub

    Private Sub PreviousButton_OnClick(sender As Object, e As RoutedEventArgs)
        OtherApi.BassPlayer1?.PreviousTrack(False, True)
    End Sub

    Private Sub PlayPauseButton_OnClick(sender As Object, e As RoutedEventArgs)
        OtherApi.BassPlayer1?.PlayPause()
    End Sub

    Private Sub StopButton_OnClick(sender As Object, e As RoutedEventArgs)
        OtherApi.BassPlayer1?.Stop()
    End Sub

    Private Sub NextButton_OnClick(sender As Object, e As RoutedEventArgs)
        OtherApi.BassPlayer1?.NextTrack(False, True)
    End Sub

    Private Sub WindowPlayer_OnClosed(sender As Object, e As EventArgs)
        OtherApi.BassPlayer1?.Stop()
        OtherApi.BassPlayer1 = Nothing
        My.Windows.WindowPlayer = Nothing
    End Sub
End Class
