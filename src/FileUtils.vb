' Reads and writes whole files as UTF-8 text and as JSON, with the JSON helpers built on the text
' helpers and MyJsonConvert. Errors are reported to MetricaManager and then swallowed, so reads
' return an empty string or a new T instead of throwing.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization
Imports System.Text

Public Class FileUtils
    Public Shared Async Function ReadTextAsync(ByVal filePath As String) As Task(Of String)
        Try
            ' A missing file gives the same empty result as an empty file, which ReadJsonAsync
            ' turns into a fresh T.
            If File.Exists(filePath) = False Then
                Return String.Empty
            End If

            Using sourceStream As FileStream = File.Open(filePath, FileMode.Open, FileAccess.Read)
                Dim result(CInt(sourceStream.Length) - 1) As Byte
                Await sourceStream.ReadAsync(result, 0, CInt(sourceStream.Length))

                Dim sContents As String = New UTF8Encoding(False).GetString(result)
                ' A leading UTF-8 byte order mark (EF BB BF) decodes to a single U+FEFF character,
                ' so dropping the first character leaves only the file's content.
                If result.Length > 2 AndAlso
                   result(0) = &HEF AndAlso
                   result(1) = &HBB AndAlso
                   result(2) = &HBF Then
                    sContents = sContents.Substring(1)
                End If

                Return sContents
            End Using
        Catch ex As Exception
            MetricaManager.ReportError(ex.Message, ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' As an Async Sub, control returns to the caller at the first Await, and write failures reach
    ''' only MetricaManager.
    ''' </summary>
    Public Shared Async Sub WriteTextAsync(ByVal filePath As String, ByVal text As String)
        Try
            ' FileMode.Create truncates an existing file, so the new text replaces all previous
            ' content.
            Using sourceStream As FileStream = File.Open(filePath, FileMode.Create, FileAccess.Write)
                Dim encodedText() As Byte = Encoding.UTF8.GetBytes(text)
                Await sourceStream.WriteAsync(encodedText, 0, encodedText.Length)
            End Using
        Catch ex As Exception
            MetricaManager.ReportError(ex.Message, ex)
        End Try
    End Sub

    Public Shared Async Function ReadJsonAsync(Of T As New)(ByVal filePath As String) As Task(Of T)
        Try
            Dim json = Await ReadTextAsync(filePath)
            ' Empty text covers a missing file, an empty file and a failed read, and each of these
            ' yields a default-constructed T.
            If json.IsNullOrEmpty Then
                Return New T
            End If

            Dim o As T = Await MyJsonConvert.DeserializeObjectAsync(Of T)(json)
            If o Is Nothing Then
                Return New T
            End If

            Return o
        Catch ex As Exception
            MetricaManager.ReportError(ex.Message, ex)
            Return New T
        End Try
    End Function

    Public Shared Async Sub WriteJsonAsync(filePath As String, o As Object)
        WriteTextAsync(filePath, Await MyJsonConvert.SerializeObjectAsync(o))
    End Sub
End Class
