' Converts values into request-parameter strings: True becomes "1", False becomes "", and an enum
' member named "none" becomes "".
Imports System.Runtime.CompilerServices

Module VKTypeExtension
    <Extension()>
    Public Function ToVKInt(a As Boolean) As String
        Return If(a = False, "", "1")
    End Function

    <Extension()>
    Public Function FromVKBool(a As Integer) As Boolean
        ' Any nonzero value counts as True; for example, 2 gives True.
        Return If(a = 0, False, True)
    End Function

    <Extension()>
    Public Function ToVKEnum(e As [Enum]) As String
        Select Case e.ToString()
            Case "none"
                Return ""
            Case Else

                Return e.ToString()
        End Select
    End Function

    <Extension()>
    Public Function ToVKEnums(Of T)(e As T()) As String
        If e Is Nothing Then
            Return ""
        End If
        ' A Nothing array gives "". Items named "none" become empty entries, so {a, none, b} gives
        ' "a,,b".
        Return String.Join(",", e.Select(Function(arg) If(arg.ToString() = "none", "", arg.ToString())).ToList())

    End Function
End Module
