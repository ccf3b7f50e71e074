' Plain property containers pair an item collection with a count and, for wall, comment and
' news-feed lists, arrays of users and groups; the classes hold no logic of their own.
Imports System.Collections.ObjectModel

Namespace ApiTypes
Public Class user_id_list
    Public Property count As Integer
    Public Property items As List(Of vk_list_user_uid)
End Class

Public Class photo_list
    Public Property count As Integer
    Public Property items As List(Of photo)
End Class

Public Class app_list
    Public Property count As Integer
    Public Property items As List(Of app)
End Class

Class wall_list
    ''' <summary>
    ''' ObservableCollection raises change notifications when items are added or removed, unlike the
    ''' List used by the counted lists.
    ''' </summary>
    Public Property items As ObservableCollection(Of wall_post)
    Public Property profiles As user()
    Public Property groups As group()
End Class

Public Class comment_list
    Public Property items As ObservableCollection(Of comment)
    Public Property count As Integer
    Public Property profiles As user()
    Public Property groups As group()
End Class

Class friend_list
    Public Property count As Integer
    Public Property items As List(Of FriendListItem)
End Class

Public Class NewsFeedVKList(Of T)
    ''' <summary>
    ''' Only this items property starts as an empty collection rather than Nothing.
    ''' </summary>
    Public Property items As New ObservableCollection(Of T)
    Public Property profiles As user()
    Public Property groups As group()
    Public Property new_offset As Integer
    Public Property next_from As String
End Class

Public Class group_list
    Public Property items As group()
End Class

End Namespace
