''' <summary>
''' Declares the settings control class, which adds no members of its own.
''' </summary>
Public NotInheritable Class ControlOtherSetting
End Class
