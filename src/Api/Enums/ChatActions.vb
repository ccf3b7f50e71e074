Imports System.Runtime.Serialization

Namespace Api.Enums
    ''' <summary>
    ''' Explicit numbers keep each action's value fixed; none = 0 is what an unset field holds.
    ''' EnumMember gives the name VK sends where it differs from the member's.
    ''' </summary>
    Public Enum ChatActions
        none = 0
        <EnumMember(Value:="chat_photo_update")> photo_update = 1
        <EnumMember(Value:="chat_photo_remove")> photo_remove = 2
        chat_create = 3
        <EnumMember(Value:="chat_title_update")> title_update = 4
        chat_invite_user = 5
        chat_kick_user = 6
        <EnumMember(Value:="chat_pin_message")> pin_message = 7
        <EnumMember(Value:="chat_unpin_message")> unpin_message = 8
        chat_invite_user_by_link = 9
    End Enum
End Namespace
