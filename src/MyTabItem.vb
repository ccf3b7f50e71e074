''' <summary>
''' The tab of an open dialog. Description holds its peer as "user_id=N" or "chat_id=N"; Title is
''' the shown header, RawTitle the name without the unread mark, and Unread that mark ("+N", or "0").
''' </summary>
Public Class MyTabItem
    Inherits TabItem

    Public Property Description As String
    Public Property RawTitle As String
    Public Property Unread As String

    Public Property Title As String
        Get
            Return CStr(Header)
        End Get
        Set(value As String)
            Header = value
        End Set
    End Property
End Class
