Namespace types
''' <summary>
''' Plain data holder with unvalidated auto-properties; unset strings stay Nothing, integers zero.
''' </summary>
Class university
    Property id As Integer
    Property name As String
    Property faculty_name As String
    Property chair_name As String
    Property graduation As Integer
End Class
End Namespace
