''' <summary>
''' Declares the control's class with no members of its own.
''' </summary>
Public Class ControlProxyOn
End Class
