' Pairs one user's profile with their last-activity status in one object.
Namespace ApiTypes
Public Class GetUserInfo
    Public Property user As user_info
    Public Property lastActivity As lastActivity
End Class
End Namespace
