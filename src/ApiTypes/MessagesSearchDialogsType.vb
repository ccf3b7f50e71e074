' Plain carrier for one dialog search result, with chat fields (title, users) and person fields
' (names, deactivated) side by side.
Namespace ApiTypes
Friend Class MessagesSearchDialogsType
    Public Property id As Integer
    Public Property type As String
    Public Property title As String
    Public Property users As Integer()
    Public Property first_name As String
    Public Property last_name As String
    Public Property deactivated As String
End Class
End Namespace
