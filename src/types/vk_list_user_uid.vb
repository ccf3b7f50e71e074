' Holds a user id along with that user's photo and full name.
Namespace types
Public Class vk_list_user_uid
    Property user_id As Integer
    Property photo As String
    Property full_name As String
End Class

End Namespace
