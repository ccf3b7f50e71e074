' Holds the data for one notification: the message, user and chat ids, and display text and tags.
Namespace types
Class Notification
    Property Message As message
    Property type As Integer
    Property user_id As Integer
    Property chat_id As Integer
    Property title As String
    Property text As String
    Property tag As String
    Property [date] As String
    Property mytag As Object
    Public Index As Integer

End Class
End Namespace
