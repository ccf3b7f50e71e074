Public Class GamepadManager

#Region "Methods"

    ''' <summary>
    ''' Always returns X.Gamepad_1; HasXinputDll reports X.IsAvailable.
    ''' </summary>
    Public Shared Function GetGamepad() As X.Gamepad
        Return X.Gamepad_1()
    End Function

    Public Shared Function HasXinputDll() As Boolean
        Return X.IsAvailable()
    End Function

#End Region

End Class

''' <summary>
''' Plain stand-in for the XInput wrapper (xinput1_4.dll): it answers as a machine that has XInput
''' and no gamepad connected.
''' </summary>
Public Class X

    Public Shared Function IsAvailable() As Boolean
        Return True
    End Function

    ''' <summary>The first gamepad, or Nothing when none is connected.</summary>
    Public Shared Function Gamepad_1() As Gamepad
        Return Nothing
    End Function

    Public Class Gamepad
        Friend Shared CapabilityFlags As Object
    End Class

End Class
