' Extends user with the fuller profile details. These cover contacts, home city, education,
' personal views, interests and profile counters, plus a flag for whether a private message can be
' sent. The class only holds data; filling it and reading it happen outside this class.
Namespace types
Friend Class user_info : Inherits user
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
    Public Property graduation As Int32
    ''' <summary>
    ''' The universities list sits alongside the single university_name, faculty_name and graduation
    ''' fields above.
    ''' </summary>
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
    Public Property can_write_private_message As Boolean
    Public Property counters As counters
End Class
End Namespace
