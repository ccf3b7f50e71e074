' Holds ten shared, mutable string fields, one per size letter; none is assigned here, so each
' starts as Nothing.
Namespace Api.Enums
Public Class photo_sizes_type
    Public Shared s As String
    Public Shared m As String
    Public Shared x As String
    Public Shared o As String
    Public Shared p As String
    Public Shared q As String
    Public Shared r As String
    Public Shared y As String
    Public Shared z As String
    Public Shared w As String
End Class
End Namespace
