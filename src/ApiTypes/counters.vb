' Groups integer tallies of one profile's content and connections, such as media, friends, groups
' and followers, as plain properties.
Namespace ApiTypes
Public Class counters
    Public Property albums As Integer
    Public Property videos As Integer
    Public Property audios As Integer
    Public Property photos As Integer
    Public Property notes As Integer
    Public Property friends As Integer
    Public Property groups As Integer
    ''' <summary>
    ''' Integer properties default to zero, so a count that is absent when the object is filled
    ''' reads as 0.
    ''' </summary>
    Public Property online_friends As Integer
    Public Property mutual_friends As Integer
    Public Property user_videos As Integer
    Public Property followers As Integer
    Public Property user_photos As Integer
    Public Property subscriptions As Integer
End Class
End Namespace
