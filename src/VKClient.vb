' Central object for one connection. Each API group, the long-poll parser, the MicroVkApi helper
' and the managers are created in field initializers with Client set to this instance. Every one
' of them therefore shares this client's AccessToken and other state. Replacing a single group
' object means setting its Client as well, or it will talk through a different client.
Imports FirstFloor.ModernUI.Presentation

Namespace Api.Ex.ApiClients
Public Class VKClient
    Inherits NotifyPropertyChanged
    Implements ApiClientBase

    ''' <summary>
    ''' Field initializers run during construction in declaration order, so each helper holds its
    ''' back-reference before any constructor body runs.
    ''' </summary>
    Public MicroVkApi As New MicroVkApi With {.Client = Me}
    Public LongPollServerParser As New LongPollServerParser With {.Client = Me}

    ''' <summary>
    ''' The token starts out empty and must be assigned before requests that need one.
    ''' </summary>
    Public AccessToken As String = ""

#Region "Api"
    Public Apps As New Api.Apps With {.Client = Me}
    Public Account As New Api.Account With {.Client = Me}
    Public Audio As New Api.Audio With {.Client = Me}
    Public Captcha As New Api.Captcha With {.Client = Me}
    Public Docs As New Api.Docs With {.Client = Me}
    Public Execute As New Api.Execute With {.Client = Me}
    Public Friends As New Api.Friends With {.Client = Me}
    Public Groups As New Api.Groups With {.Client = Me}
    Public Likes As New Api.Likes With {.Client = Me}
    Public Messages As New Api.Messages With {.Client = Me}
    Public Newsfeed As New Api.Newsfeed With {.Client = Me}
    Public Notifications As New Api.Notifications With {.Client = Me}
    Public Photos As New Api.Photos With {.Client = Me}
    Public Polls As New Api.Polls With {.Client = Me}
    Public Search As New Api.Search With {.Client = Me}
    Public Stats As New Api.Stats With {.Client = Me}
    Public Status As New Api.Status With {.Client = Me}
    Public Storage As New Api.Storage With {.Client = Me}
    Public Store As New Api.Store With {.Client = Me}
    Public Users As New Api.Users With {.Client = Me}
    Public Utils As New Api.Utils With {.Client = Me}
    Public Video As New Api.Video With {.Client = Me}
    Public Wall As New Api.Wall With {.Client = Me}
#End Region

#Region "Managers"

    ''' <summary>
    ''' VKManagers receives this client, and its lazily built managers inherit the same reference.
    ''' </summary>
    Public Managers As New VKManagers With {.Client = Me}


#End Region


#Region "Stuff"
    ''' <summary>
    ''' A loose integer slot on the client; nothing in this class reads or writes it.
    ''' </summary>
    Public TempUnreadId As Integer

#End Region
End Class

''' <summary>
''' Marks a class as an API connection.
''' </summary>
Public Interface ApiClientBase
End Interface
End Namespace
