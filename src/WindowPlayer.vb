''' <summary>The audio player window (My.Windows.WindowPlayer).</summary>
Public Class WindowPlayer
    Inherits Window

    ''' <summary>
    ''' Plays a random track of the user's audio; the media keys call it while no player is open.
    ''' The player itself comes with the audio part of the program, so for now nothing plays.
    ''' </summary>
    Public Shared Function PlayRandom() As Task
        Return Task.CompletedTask
    End Function
End Class
