Imports MicroVK.ApiTypes

''' <summary>
''' The API's reply: response holds the result, or error says why there is none.
''' </summary>
Public Class VKResponse(Of T)
    Public Property response As T
    Public Property [error] As VKError
End Class

''' <summary>
''' A page of a list: count is the total on the server, items the part that came.
''' </summary>
Public Class VKList(Of T)
    Public Property count As Integer
    Public Property items As List(Of T)
End Class

''' <summary>
''' Likes count after likes.add or likes.delete.
''' </summary>
Public Class LikesCount
    Public Property likes As Integer
End Class

''' <summary>
''' One of the user's news lists.
''' </summary>
Public Class NewsList
    Public Property id As Integer
    Public Property title As String
End Class
