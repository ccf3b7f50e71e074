' A search result that can wrap a profile or a group, or carry its own fields. The id, name and
' photo_50 getters try the wrapped profile first, then the group, then type and the stored values;
' myDescription also checks both wraps first. Setters only write the backing fields, so a getter
' can return something other than what was set.
Imports MicroVK.Api

Namespace ApiTypes
    Public Class SearchHints
        Public Property section As String
        Public Property profile As user
        Public Property group As group
        ''' <summary>
        ''' A group id is negated, so group 42 reads as -42. With no wrap, stored 7 stays 7 when
        ''' type is 0 or chat and reads as -7 for any other type.
        ''' </summary>
        Public Property id As Integer
            Get
                If profile IsNot Nothing Then Return profile.id
                If group IsNot Nothing Then Return -group.id
                If type = 0 OrElse type = Enums.FromTypes.chat Then
                    Return _id
                End If
                Return -_id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Public Property first_name As String
        Public Property last_name As String

        ''' <summary>
        ''' The profile type joins first and last name with one space, and chat uses title. Only
        ''' other types return the stored _name.
        ''' </summary>
        Public Property name As String
            Get
                If profile IsNot Nothing Then Return profile.full_name
                If group IsNot Nothing Then Return group.name
                If type = Enums.FromTypes.profile Then Return first_name & " " & last_name
                If type = Enums.FromTypes.chat Then Return title
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property type As Enums.FromTypes
        Public Property title As String

        Public Property photo_50 As String
            Get
                If profile IsNot Nothing Then Return profile.photo_50
                If group IsNot Nothing Then Return group.photo_50
                Return _photo50
            End Get
            Set(ByVal value As String)
                _photo50 = value
            End Set
        End Property

        Public Property users As Integer()
        Public Property screen_name As String
        Public Property description As String

        ''' <summary>
        ''' Chat produces the resource label plus the member count, so three users give "label (3)".
        ''' users must be set for chat, or Length throws.
        ''' </summary>
        Public ReadOnly Property myDescription As String
            Get
                If profile IsNot Nothing Then Return description
                If group IsNot Nothing Then Return description
                If type = Enums.FromTypes.profile Then Return screen_name
                If type = Enums.FromTypes.chat Then Return My.Resources.chat_users & " (" & users.Length & ")"
                Return screen_name
            End Get
        End Property

        Public Property photo As String

        Private _id As Integer
        Private _name As String
        Private _photo50 As String
    End Class
End Namespace
