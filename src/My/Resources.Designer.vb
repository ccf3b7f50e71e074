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

        Public ReadOnly Property ApiError14() As String
            Get
                Return ResourceManager.GetString("ApiError14", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ApiError17() As String
            Get
                Return ResourceManager.GetString("ApiError17", resourceCulture)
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

        Public ReadOnly Property Xinput1_4DllError() As String
            Get
                Return ResourceManager.GetString("Xinput1_4DllError", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
