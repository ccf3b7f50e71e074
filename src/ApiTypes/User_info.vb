' Extends the base user type with a fuller profile: contacts, education, interests, personal
' details, counters, and whether a private message can be sent. All members are plain
' auto-properties with no change notification. Nested parts such as city, personal and counters
' are separate types that stay Nothing until assigned.
Namespace ApiTypes
Public Class user_info
    Inherits user
    Public Property photo_200_orig As String
    Public Property nickname As String
    Public Property bdate As String
    Public Property city As city
    Public Property home_town As String
    Public Property mobile_phone As String
    Public Property home_phone As String
    Public Property skype As String
    Public Property site As String
    Public Property university_name As String
    Public Property faculty_name As String
    Public Property education_form As String
    ''' <summary>
    ''' Int32, so a missing graduation year reads as 0 rather than empty.
    ''' </summary>
    Public Property graduation As Int32
    Public Property universities As List(Of university)
    Public Property personal As personal
    Public Property activities As String
    Public Property interests As String
    Public Property music As String
    Public Property movies As String
    Public Property tv As String
    Public Property books As String
    Public Property games As String
    Public Property about As String
    Public Property quotes As String
    ''' <summary>
    ''' может ли текущий пользователь отправить личное сообщение данному пользователю
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property can_write_private_message As Boolean
    Public Property counters As counters
End Class
End Namespace
