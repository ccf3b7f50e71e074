' Represents one search result. It wraps a user profile, a group, or neither, in which case it
' uses its own fields. The `id`, `name` and `photo_50` properties prefer the wrapped profile, then
' the group. Only after that do they fall back to stored values, chosen by `type`. `mydescription`
' builds a display subtitle in the same order.
Imports MicroVK.Api
Imports MicroVK.Api.Enums

Namespace types
Public Class SearchHints
    Property section As String
    Property profile As user
    Property group As group
    Property id As Integer
        Get
            ' Group ids are returned negated, so a group with id 15 yields -15. With neither a
            ' profile nor a group, the stored id is returned unchanged for type 0 or `chat`, and
            ' negated for any other type.
            If profile IsNot Nothing Then
                Return profile.id
            ElseIf Me.group IsNot Nothing Then
                Return -Me.group.id
            ElseIf type = 0 OrElse type = FromTypes.chat Then
                Return _id1
            Else
                Return -_id1
            End If
        End Get
        Set(value As Integer)
            _id1 = value
        End Set
    End Property
    Property first_name As String
    Property last_name As String
    ''' <summary>
    ''' The setter's stored value is returned only when there is no profile or group and `type` is
    ''' neither `profile` nor `chat`. Profiles join first and last names, and chats use `title`.
    ''' </summary>
    Property name As String
        Get
            If profile IsNot Nothing Then
                Return profile.full_name
            ElseIf Me.group IsNot Nothing Then
                Return Me.group.name
            ElseIf type = FromTypes.profile Then
                Return first_name + " " + last_name
            ElseIf type = FromTypes.chat Then
                Return title
            Else
                Return _name1
            End If

        End Get
        Set(value As String)
            _name1 = value
        End Set
    End Property
    Property type As FromTypes
    Property title As String
    Property photo_50 As String
        Get
            If profile IsNot Nothing Then
                Return profile.photo_50
            ElseIf Me.group IsNot Nothing Then
                Return Me.group.photo_50
            Else
                Return _photo50
            End If

        End Get
        Set(value As String)
            _photo50 = value
        End Set
    End Property

    Property users As Integer()
    Property screen_name As String
    Property description As String
    ReadOnly Property mydescription As String
        Get
            If profile IsNot Nothing Then
                Return description
            ElseIf Me.group IsNot Nothing Then
                Return description
            ElseIf type = FromTypes.profile Then
                Return screen_name
            ElseIf type = FromTypes.chat Then
                ' `users` must be set for chats. Its length is shown in parentheses, so three
                ' members give the resource text followed by " (3)".
                Return My.Resources.chat_users + " (" & users.Length & ")"
            Else
                Return screen_name
            End If
        End Get
    End Property
    Property photo As String
    Private _id1 As Integer
    Private _name1 As String
    Private _photo50 As String
End Class

End Namespace
