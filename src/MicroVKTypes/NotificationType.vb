Namespace MicroVKTypes
    ''' <summary>
    ''' The kinds of pop-up notification. The values are the long-poll event codes they come from,
    ''' with 40 for a new message in a group chat and 41 for a message sent; the settings name
    ''' them by these numbers (Notification3, NColor40 …).
    ''' </summary>
    Public Enum NotificationType
        MessageDelete = 3
        MessageAdd = 4
        MessageAddChat = 40
        MessageSendSuccessfully = 41
        FriendOnline = 8
        FriendOffline = 9
        LoadFriendsCount = 61
        FriendOnlineList = 62
    End Enum
End Namespace
