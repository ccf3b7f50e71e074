' Routes the keyboard media keys to the audio player through the HotKeyManager from
' MicroVK.CSharp.Helpers, registered against the main window's handle. InitializeHotkeys therefore
' needs Application.Current.MainWindow to exist with its window handle already created.
Imports System.Windows
Imports System.Windows.Input
Imports MicroVK.CSharp.Helpers

Public Class HotKeyManager

    ''' <summary>
    ''' Kept in a shared field so the registrations stay referenced after InitializeHotkeys returns.
    ''' </summary>
    Private Shared _mediaKeys As CSharp.Helpers.HotKeyManager

    Friend Shared Sub InitializeHotkeys()
        _mediaKeys = New CSharp.Helpers.HotKeyManager(New Interop.WindowInteropHelper(Application.Current.MainWindow).Handle)
        ' Each handler reads IsMediaKey at press time, so turning the setting off silences the
        ' keys without unregistering them. With no player yet, next, previous and play/pause start
        ' random playback instead.
        _mediaKeys.RegisterHotkey(ModifierKeys.None, Key.MediaNextTrack, Async Sub(pressedKey)
                                                                             If Not My.Settings.IsMediaKey Then Exit Sub
                                                                             If OtherApi.BassPlayer1 Is Nothing Then Await WindowPlayer.PlayRandom() Else OtherApi.BassPlayer1?.NextTrack(False, True)
                                                                         End Sub)
        _mediaKeys.RegisterHotkey(ModifierKeys.None, Key.MediaPreviousTrack, Async Sub(pressedKey)
                                                                                 If Not My.Settings.IsMediaKey Then Exit Sub
                                                                                 If OtherApi.BassPlayer1 Is Nothing Then Await WindowPlayer.PlayRandom() Else OtherApi.BassPlayer1?.PreviousTrack(False, True)
                                                                             End Sub)
        ' Stop has no fallback: with no player the key does nothing.
        _mediaKeys.RegisterHotkey(ModifierKeys.None, Key.MediaStop, Sub(pressedKey)
                                                                        If Not My.Settings.IsMediaKey Then Exit Sub
                                                                        If OtherApi.BassPlayer1 IsNot Nothing Then OtherApi.BassPlayer1?.Stop()
                                                                    End Sub)
        _mediaKeys.RegisterHotkey(ModifierKeys.None, Key.MediaPlayPause, Async Sub(pressedKey)
                                                                             If Not My.Settings.IsMediaKey Then Exit Sub
                                                                             If OtherApi.BassPlayer1 Is Nothing Then Await WindowPlayer.PlayRandom() Else OtherApi.BassPlayer1?.PlayPause()
                                                                         End Sub)
    End Sub
End Class
