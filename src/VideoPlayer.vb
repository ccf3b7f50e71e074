''' <summary>The window that plays a video (My.Windows.VideoPlayer).</summary>
Public Class VideoPlayer
    Inherits Window
End Class
