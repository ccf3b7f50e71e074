' Holds a single integer array of inactive notification identifiers.
Namespace OtherLib
Public Class NoticeSettings
    Public Property InActiveNotifications As Integer()
End Class
End Namespace
