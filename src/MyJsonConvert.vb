' Installs global Json.NET default settings whose error handler reports each serialization error
' and marks it handled, so one bad value does not abort the whole conversion. It also offers Task
' wrappers that run JsonConvert calls on a background task. Only calls made after Init pick up the
' handler.
Imports System.Reflection
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization

Public Class MyJsonConvert

    Shared Sub Init()
        JsonConvert.DefaultSettings =
            Function()
                Dim Res = New JsonSerializerSettings
                Res.Error = AddressOf JsonConvert_Error
                Return Res
            End Function
    End Sub

    Private Shared Sub JsonConvert_Error(sender As Object, e As ErrorEventArgs)
        ' A failing field, array item or unmatched name has no property here and is only reported.
        Dim prop As PropertyInfo = If(e.ErrorContext.Member Is Nothing, Nothing, e.CurrentObject?.GetType().GetProperty(e.ErrorContext.Member.ToString()))
        Dim propType As Type = prop?.PropertyType
        ' An enum property that has a member named exactly "none" is reset to it, so an unknown
        ' name such as "status":"weird" leaves the property at none.
        If propType IsNot Nothing AndAlso propType.IsEnum AndAlso [Enum].IsDefined(propType, "none") Then
            Dim toAssign = [Enum].Parse(propType, "none")
            prop.SetValue(e.CurrentObject, toAssign, Nothing)
        End If
        MetricaManager.ReportError(e.ErrorContext.Error.Message, e.ErrorContext.Error)

        e.ErrorContext.Handled = True
    End Sub

    Public Shared Function DeserializeObjectAsync(Of T)(jsonString As String, settings As JsonSerializerSettings) As Task(Of T)
        Return Task.Factory.StartNew(Function() JsonConvert.DeserializeObject(Of T)(jsonString, settings))
    End Function

    ''' <summary>
    ''' Passing Nothing settings still picks up the defaults installed by Init.
    ''' </summary>
    Public Shared Function DeserializeObjectAsync(Of T)(value As String) As Task(Of T)
        Return DeserializeObjectAsync(Of T)(value, Nothing)
    End Function

    Public Shared Function DeserializeObjectAsync(value As String) As Task(Of Object)
        Return DeserializeObjectAsync(value, Nothing, Nothing)
    End Function

    Public Shared Function DeserializeObjectAsync(value As String, type As Type, settings As JsonSerializerSettings) _
        As Task(Of Object)
        Return Task.Factory.StartNew(Function() JsonConvert.DeserializeObject(value, type, settings))
    End Function

    Public Shared Function SerializeObjectAsync(value As Object) As Task(Of String)
        Return Task.Factory.StartNew(Function() JsonConvert.SerializeObject(value, Formatting.None))
    End Function

End Class
