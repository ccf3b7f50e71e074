Namespace My.Resources

    ''' <summary>
    ''' The program's strings (Resources.resx), one property a key; the culture follows the UI's
    ''' unless Culture is set.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Public Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MicroVK.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Public ReadOnly Property addToYourAudio() As String
            Get
                Return ResourceManager.GetString("addToYourAudio", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError10() As String
            Get
                Return ResourceManager.GetString("ApiError10", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError14() As String
            Get
                Return ResourceManager.GetString("ApiError14", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError15() As String
            Get
                Return ResourceManager.GetString("ApiError15", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError17() As String
            Get
                Return ResourceManager.GetString("ApiError17", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError18() As String
            Get
                Return ResourceManager.GetString("ApiError18", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError30() As String
            Get
                Return ResourceManager.GetString("ApiError30", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError6() As String
            Get
                Return ResourceManager.GetString("ApiError6", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError7() As String
            Get
                Return ResourceManager.GetString("ApiError7", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError9() As String
            Get
                Return ResourceManager.GetString("ApiError9", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError900() As String
            Get
                Return ResourceManager.GetString("ApiError900", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError901() As String
            Get
                Return ResourceManager.GetString("ApiError901", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError902() As String
            Get
                Return ResourceManager.GetString("ApiError902", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AttachmentError1() As String
            Get
                Return ResourceManager.GetString("AttachmentError1", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AttachmentError2() As String
            Get
                Return ResourceManager.GetString("AttachmentError2", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property attachments() As String
            Get
                Return ResourceManager.GetString("attachments", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property audio() As String
            Get
                Return ResourceManager.GetString("audio", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property [call]() As String
            Get
                Return ResourceManager.GetString("call", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property cancel() As String
            Get
                Return ResourceManager.GetString("cancel", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property chat_users() As String
            Get
                Return ResourceManager.GetString("chat_users", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property comments() As String
            Get
                Return ResourceManager.GetString("comments", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property confirmation() As String
            Get
                Return ResourceManager.GetString("confirmation", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Connection_settings() As String
            Get
                Return ResourceManager.GetString("Connection_settings", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property doc() As String
            Get
                Return ResourceManager.GetString("doc", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DownloadingApplicationFiles() As String
            Get
                Return ResourceManager.GetString("DownloadingApplicationFiles", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DownloadingApplicationInformation() As String
            Get
                Return ResourceManager.GetString("DownloadingApplicationInformation", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DownloadingDeploymentInformation() As String
            Get
                Return ResourceManager.GetString("DownloadingDeploymentInformation", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Game() As String
            Get
                Return ResourceManager.GetString("Game", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property gift() As String
            Get
                Return ResourceManager.GetString("gift", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property is_typing() As String
            Get
                Return ResourceManager.GetString("is_typing", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property LastActivity() As String
            Get
                Return ResourceManager.GetString("LastActivity", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property LastActyvity1() As String
            Get
                Return ResourceManager.GetString("LastActyvity1", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property latest_version() As String
            Get
                Return ResourceManager.GetString("latest_version", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property link() As String
            Get
                Return ResourceManager.GetString("link", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property market() As String
            Get
                Return ResourceManager.GetString("market", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Messages() As String
            Get
                Return ResourceManager.GetString("Messages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property notifycation_aligment() As String
            Get
                Return ResourceManager.GetString("notifycation_aligment", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property notifycation_color_prewiew() As String
            Get
                Return ResourceManager.GetString("notifycation_color_prewiew", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NotifycationConvert3() As String
            Get
                Return ResourceManager.GetString("NotifycationConvert3", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NotifycationConvert4() As String
            Get
                Return ResourceManager.GetString("NotifycationConvert4", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NotifycationConvert61() As String
            Get
                Return ResourceManager.GetString("NotifycationConvert61", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NotifycationConvert62() As String
            Get
                Return ResourceManager.GetString("NotifycationConvert62", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NotifycationConvert8() As String
            Get
                Return ResourceManager.GetString("NotifycationConvert8", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NotifycationConvert9() As String
            Get
                Return ResourceManager.GetString("NotifycationConvert9", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Online() As String
            Get
                Return ResourceManager.GetString("Online", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property photo() As String
            Get
                Return ResourceManager.GetString("photo", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property poll() As String
            Get
                Return ResourceManager.GetString("poll", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property post() As String
            Get
                Return ResourceManager.GetString("post", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property properties() As String
            Get
                Return ResourceManager.GetString("properties", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property SendSuccessfully() As String
            Get
                Return ResourceManager.GetString("SendSuccessfully", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Share() As String
            Get
                Return ResourceManager.GetString("Share", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property sticker() As String
            Get
                Return ResourceManager.GetString("sticker", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property unknown() As String
            Get
                Return ResourceManager.GetString("unknown", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property UpdateAvailable() As String
            Get
                Return ResourceManager.GetString("UpdateAvailable", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property video() As String
            Get
                Return ResourceManager.GetString("video", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property wall() As String
            Get
                Return ResourceManager.GetString("wall", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property wall_reply() As String
            Get
                Return ResourceManager.GetString("wall_reply", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Xinput1_4DllError() As String
            Get
                Return ResourceManager.GetString("Xinput1_4DllError", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
