Imports System.IO
Imports System.Text
Imports MicroVK.ApiTypes

Public Class ApiTests
    Public Shared ReadOnly Property IsCacheApi As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property IsCacheLongPool As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Shared by every method here; set once by Init to the ApiCache folder beside MicroVK.sln, and
    ''' reused for the rest of the process.
    ''' </summary>
    Private Shared cachePath As String

    Private Shared Sub Init()
        If cachePath.IsNullOrEmpty Then
            ' Walks three levels up from the working directory; the exception below stops any
            ' cache use when MicroVK.sln is not found there.
            cachePath = Directory.GetParent(Directory.GetParent(Directory.GetParent(Directory.GetCurrentDirectory()).FullName).FullName).FullName
            If Not (File.Exists(Path.Combine(cachePath, "MicroVK.sln"))) Then
                Throw New Exception
            End If
            cachePath = Path.Combine(cachePath, "ApiCache")
        End If
    End Sub

    ''' <summary>
    ''' Being an Async Sub, it returns to the caller at the first Await, so callers cannot wait for
    ''' the file to be written. Example: method "messages.send" is split on "." into folder
    ''' ApiCache\messages and file send.json.
    ''' </summary>
    Public Shared Async Sub Save(Of T)(vkResponse As VKResponse(Of T), method As String, postString As String)
        Init()
        Dim splitMethod = method.SplitEx(".")
        Dim ns = splitMethod(0)
        Dim fileName = splitMethod(1) & ".json"

        Dim folderPath = Path.Combine(cachePath, ns)
        If Not Directory.Exists(folderPath) Then
            Directory.CreateDirectory(folderPath)
        End If
        ' Stores the method and request string with the response, so each cached file shows which
        ' call produced it.
        Dim cachesJson = New CacheResponse(Of T)(vkResponse, method, postString)
        Dim objectResult = Await MyJsonConvert.SerializeObjectAsync(cachesJson)

        Await WriteTextAsync(Path.Combine(folderPath, fileName), objectResult)
    End Sub

    Public Shared Async Function WriteTextAsync(filePath As String, text As String) As Task
        Dim encodedText As Byte() = Encoding.UTF8.GetBytes(text)

        ' FileMode.Create truncates an existing file, so a later Save for the same method replaces
        ' the earlier one; FileShare.None locks the file while writing.
        Using sourceStream = New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.None, 4096, True)
            Await sourceStream.WriteAsync(encodedText, 0, encodedText.Length)
        End Using
    End Function

    Public Shared Async Function LoadTextAsync(filePath As String) As Task(Of String)
        Dim result As String

        Using sourceStream = New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.None, 4096, True)
            ' The buffer is sized to the whole file, so the file must fit in an Integer length; an
            ' empty file gives a zero-length buffer and an empty string.
            Dim encodedText As Byte() = New Byte(CInt(sourceStream.Length - 1)) {}

            Await sourceStream.ReadAsync(encodedText, 0, CInt(sourceStream.Length))
            result = Encoding.UTF8.GetString(encodedText)
        End Using

        Return result
    End Function

    Public Shared Async Function LoadLongPollUpdatesAsync() As Task(Of String)
        Init()
        ' Reads the fixed file LongPoolTest\1_updates.json under the cache folder; Init must run
        ' first so cachePath is set.
        Return Await LoadTextAsync(Path.Combine(Path.Combine(cachePath, "LongPoolTest"), 1 & "_updates.json"))
    End Function
End Class

Public Class CacheResponse(Of T)
    Public method As String
    Public request As String
    Public response As VKResponse(Of T)

    Public Sub New(vkResponse As VKResponse(Of T), method As String, postString As String)
        Me.method = method
        Me.request = postString
        Me.response = vkResponse
    End Sub
End Class

Public Class conversation_with_message
    Inherits FirstFloor.ModernUI.Presentation.NotifyPropertyChanged

    ''' <summary>
    ''' Only user and last_message raise PropertyChanged; verified and conversation change without
    ''' notifying bound views.
    ''' </summary>
    Public Property user As user
        Get
            Return _user
        End Get
        Set(ByVal Value As user)
            Me._user = Value
            OnPropertyChanged("user")
        End Set
    End Property
    Dim _user As user
    Public Property verified As Boolean
    Public Property conversation As Api.conversation
    Public Property last_message As message
        Get
            Return _last_message
        End Get
        Set(ByVal Value As message)
            Me._last_message = Value
            OnPropertyChanged("last_message")
        End Set
    End Property
    Dim _last_message As message
End Class

Public Class keyboard_vk

End Class

Public Class CommentId
    Public comment_id As Integer

End Class

Public Class SendResponse
    Public peer_id As Integer
    Public message_id As Integer
    Public [error] As MicroVK.ApiTypes.VKError
End Class

''' <summary>
''' Extends VKList with an unread count plus the user and group objects returned alongside the
''' items.
''' </summary>
Public Class ExVKList(Of T)
    Inherits VKList(Of T)
    Public Property unread_count As Integer
    Public Property profiles As user()
    Public Property groups As group()
End Class
