Imports System.Runtime.CompilerServices
Imports JetBrains.Annotations
Imports MicroVK.types

Namespace Api
    Class MicroVkApi

        <CanBeNull>
        Private fiels As MainWindow

        <CanBeNull>
        Public Shared Function Foo As user
            Return Nothing
        End Function

        Public Sub Fdf()
            Dim u = Foo1(Nothing)
            Dim s = u.deactivated.Any
            fiels.Show()
        End Sub

        <CanBeNull>
        Public Function Foo1(<CanBeNull> u As user) As user
            u.first_name = ""
            Dim s = "fdf"
            s = s.Replace("", "fdf")
            Return Nothing
        End Function

        <DebuggerStepThrough>
        <CanBeNull>
        Public Shared Async Function GetResponse(Of T)(method As String, Optional ByVal args As String(,) = Nothing, Optional ByVal useServiceToken As Boolean = False) As Task(Of T)

            Dim RequestString As String = ""
            Dim AnswerTag As String = ""
            If args IsNot Nothing Then
                For i As Integer = 0 To args.GetLength(0) - 1
                    If Not args(i, 1).IsNullOrEmpty Then
                        If Not String.IsNullOrEmpty(args(i, 0)) Then
                            RequestString = $"{RequestString + args(i, 0)}={args(i, 1)}&"

                        Else
                            RequestString = $"{RequestString + args(i, 1)}&"
                        End If
                    End If
                Next
            End If

            Dim MethodName As String
            If method.IndexOf("@"c) > 0 Then
                MethodName = method.Split("@"c)(0)
                AnswerTag = method.Split("@"c)(1)
            Else
                MethodName = method
            End If

            Dim value = Await OtherApi.VkPost(MethodName, RequestString, False, "", useServiceToken)
            If value?.ToString() <> "" Then

                If AnswerTag = "" Then
                    Dim result = Await MyJsonConvert.DeserializeObjectAsync(Of T)(value.ToString())
                    Return result
                Else
                    Dim result = Await MyJsonConvert.DeserializeObjectAsync(Of T)(value(AnswerTag).ToString())
                    Return result
                End If
            End If

            Return Nothing
        End Function
    End Class
End Namespace
