' Converts booleans, integers and enums to and from the string and number forms used in API
' parameters, mapping false and "none" to empty text.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports System.Linq
Namespace Api.Ex
Module VKTypeExtension

    <Extension()>
    Public Function ToVKInt(a As Boolean) As String
        ' False yields "" rather than "0", so GetResponse drops the parameter entirely.
        Return If(a, "1", "")
    End Function

    <Extension()>
    Public Function FromVKBool(a As Integer) As Boolean
        Return a <> 0
    End Function

    <Extension()>
    Public Function ToVKEnum([e] As [Enum]) As String
        Dim s = e.ToString()
        Return If(s = "none", "", s)
    End Function

    <Extension()>
    Public Function ToVKEnums(Of T)(e As T()) As String
        ' A Nothing array gives "". "none" items leave empty slots, e.g. {a, none, b} gives
        ' "a,,b".
        Return If(e Is Nothing, "", String.Join(",", e.Select(Function(arg) If(arg.ToString() = "none", "", arg.ToString())).ToList()))
    End Function

End Module
End Namespace
