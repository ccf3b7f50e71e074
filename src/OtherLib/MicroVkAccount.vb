' Holds an account's display name, photo, access token and identifier.
Namespace OtherLib

Public Class MicroVkAccount
    Public Property full_name As String

    Public Property photo As String

    Public Property AccessToken As String

    Public Property id As String
End Class
End Namespace
