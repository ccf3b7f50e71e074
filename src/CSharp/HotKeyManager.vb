Imports System.Runtime.InteropServices
Imports System.Windows.Interop

Namespace CSharp.Helpers
    ''' <summary>
    ''' System-wide hot keys of a window: each registration claims a key combination through user32's
    ''' RegisterHotKey, and the WM_HOTKEY message that comes for it through the thread's message loop
    ''' runs its action with the key. A zero window handle ties the keys to the thread instead.
    ''' </summary>
    Public Class HotKeyManager
        Private Const WmHotkey As Integer = &H312

        Private ReadOnly _window As IntPtr
        Private ReadOnly _hotkeys As New List(Of Tuple(Of Key, Action(Of Key)))

        <DllImport("user32.dll", EntryPoint:="RegisterHotKey")>
        Private Shared Function NativeRegisterHotKey(hWnd As IntPtr, id As Integer, modifiers As UInteger, virtualKey As UInteger) As Boolean
        End Function

        Public Sub New(window As IntPtr)
            _window = window
            AddHandler ComponentDispatcher.ThreadFilterMessage, AddressOf OnThreadMessage
        End Sub

        ''' <summary>
        ''' Runs action whenever modifiers+key is pressed, in any program; False when another program
        ''' holds that combination. ModifierKeys has the values RegisterHotKey takes.
        ''' </summary>
        Public Function RegisterHotkey(modifiers As ModifierKeys, key As Key, action As Action(Of Key)) As Boolean
            If Not NativeRegisterHotKey(_window, _hotkeys.Count + 1, CUInt(modifiers), CUInt(KeyInterop.VirtualKeyFromKey(key))) Then Return False
            _hotkeys.Add(Tuple.Create(key, action))
            Return True
        End Function

        Private Sub OnThreadMessage(ByRef msg As MSG, ByRef handled As Boolean)
            If msg.message <> WmHotkey OrElse msg.hwnd <> _window Then Return
            Dim id = msg.wParam.ToInt32()
            If id < 1 OrElse id > _hotkeys.Count Then Return
            _hotkeys(id - 1).Item2.Invoke(_hotkeys(id - 1).Item1)
            handled = True
        End Sub
    End Class
End Namespace
