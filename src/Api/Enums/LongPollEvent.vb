' Names the integer codes that open each long-poll update array; ServerUpdate casts the first
' array element to this type. The values are sparse: 0 to 13 run in sequence, then jump to 51, 61,
' 62, 70, 80 and 114.
Namespace Api
Namespace Enums
    Public Enum LongPollEvent As Integer
        DeleteMessage = 0
        ReplacingMessageFlags = 1
        SetMessageFlags = 2
        ResetMessageFlags = 3
        NewMessage = 4
        EditMessage = 5
        ReadingAllIncomingMessages = 6
        ReadAllOutgoingMessages = 7
        FriendOnline = 8
        FriendOffline = 9
        ResetDialogFlags = 10
        ReplacingDialogFlags = 11
        SetDialogFlags = 12
        DeletingAllMessagesInDialog = 13
        ChatSettingChanged = 51
        UserTypesTextInDialog = 61
        UserTypesTextInChat = 62
        UserСall = 70
        UnreadCountChanged = 80
        ChangedNotificationSettings = 114
    End Enum
End Namespace
End Namespace
