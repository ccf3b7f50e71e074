' Wraps the VK photos API methods, and each one forwards a method name and a two-dimensional array
' of name/value parameter pairs to MicroVkApi.GetResponse, typed to the expected result. The
' upload-server methods and the matching save methods serve VK's two-step photo upload, where the
' save call sends back the server, photo and hash fields of an upload response. GetComments is the
' only method that works on the response before returning it.
Namespace Api
    Partial Public Class Photos : Inherits Ex.ApiClients.VkClientBase
        Public Async Function [Get](param As String) As Task(Of VKList(Of ApiTypes.photo))
            Return Await MicroVkApi.GetResponse(Of VKList(Of ApiTypes.photo))("photos.get",
                                                                              New String(,) {{"", param}}, False, 0)
        End Function


        ''' <summary>
        ''' The photos string is sent unchanged under "photos", so the caller must already have it
        ''' in the form the API expects.
        ''' </summary>
        Public Async Function GetById(photos As String) As Task(Of ApiTypes.photo())
            Return Await MicroVkApi.GetResponse(Of ApiTypes.photo())("photos.getById",
                                                                     New String(,) {{"photos", photos}}, False, 0)
        End Function

#Region "Photos ////"


        ''' <summary>
        ''' group_id is sent as given, even if it is Nothing or empty.
        ''' </summary>
        Public Async Function SaveWallPhoto(upload As ApiTypes.ResponseUploadServer, group_id As String) _
            As Task(Of ApiTypes.photo())
            Return Await MicroVkApi.GetResponse(Of ApiTypes.photo())("photos.saveWallPhoto",
                                                                     New String(,) _
                                                                     {
                                                                         {"server", upload.server}, {"photo", upload.photo},
                                                                         {"hash", upload.hash},
                                                                         {"group_id", group_id}
                                                                     }, False, 0)
        End Function

        Public Async Function GetWallUploadServer() As Task(Of ApiTypes.UploadServer)
            ' Passing Nothing sends no parameters beyond the method name.
            Return Await MicroVkApi.GetResponse(Of ApiTypes.UploadServer)("photos.getWallUploadServer", Nothing, False, 0)
        End Function

        Public Async Function GetMessagesUploadServer() As Task(Of ApiTypes.UploadServer)
            Return Await MicroVkApi.GetResponse(Of ApiTypes.UploadServer)("photos.getMessagesUploadServer", Nothing, False, 0)
        End Function


        Public Async Function SaveMessagesPhoto(upload As ApiTypes.ResponseUploadServer) As Task(Of ApiTypes.photo())
            Return Await MicroVkApi.GetResponse(Of ApiTypes.photo())("photos.saveMessagesPhoto",
                                                                     New String(,) _
                                                                     {
                                                                         {"server", upload.server}, {"photo", upload.photo},
                                                                         {"hash", upload.hash}
                                                                     }, False, 0)
        End Function

        Public Async Function GetComments(owner_id As String, photo_id As String, Optional offset As Integer = 0) As Task(Of List(Of ApiTypes.comment))
            ' Setting extended and need_likes to "1" asks for profiles and groups alongside the
            ' comments, which ProcessingComments then receives.
            Dim result = Await MicroVkApi.GetResponse(Of ExVKList(Of ApiTypes.comment))(
                       "photos.getComments", New [String](,) {{"owner_id", owner_id}, {"photo_id", photo_id}, {"offset", offset.ToEmptyStringIfZero()}, {"extended", "1"}, {"need_likes", "1"}}, False, 0)
            ' A Nothing response skips processing, and the ?. below then returns Nothing rather
            ' than throwing. Otherwise the same items list handed to ProcessingComments is the one
            ' returned.
            If result IsNot Nothing Then Ex.ApiHelper.ProcessingComments(result.items, result.profiles, result.groups)
            Return result?.items
        End Function

#End Region
    End Class
End Namespace
