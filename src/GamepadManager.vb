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

Public Class X

    Public Class Gamepad
        Friend Shared CapabilityFlags As Object
    End Class

End Class
