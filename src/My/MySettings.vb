Namespace My

    ''' <summary>
    ''' The user's settings, kept by the framework's settings provider in the user's profile. Each
    ''' property is one setting; NotificationN and NColorN exist for each notification type N the
    ''' notification code reads by name through PropertyValues.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' The one shared instance that Default hands out. ApplicationSettingsBase.Synchronized
        ''' wraps it so that reads and writes through its indexer take a lock. Code on any thread
        ''' can therefore use it, not only the UI thread. Creating another MySettings with New would
        ''' skip that wrapper and hold a separate copy of every value.
        ''' </summary>
        Private Shared ReadOnly defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        ''' <summary>
        ''' The name is bracketed because Default is a Visual Basic keyword. Every caller gets the
        ''' same wrapped instance, so a value set anywhere in the program is seen everywhere at
        ''' once.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Every property below follows this pattern. The string given to the indexer must match
        ''' the property's own name, because ApplicationSettingsBase finds the setting by that name
        ''' and throws SettingsPropertyNotFoundException for an unknown one. When nothing is stored
        ''' yet, the DefaultSettingValue text is converted to the property's type on first read.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property AccessToken() As String
            Get
                ' The indexer returns Object. The settings provider has already turned the stored
                ' text into a String, so CType here only narrows the reference and does no
                ' parsing.
                Return CType(Me("AccessToken"), String)
            End Get
            Set
                ' Assigning changes only the value held in memory. It is written to the user's
                ' profile when Save, a member of ApplicationSettingsBase, is called on the
                ' settings object, not at this point.
                Me("AccessToken") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property redirect_uri() As String
            Get
                Return CType(Me("redirect_uri"), String)
            End Get
            Set
                Me("redirect_uri") = Value
            End Set
        End Property

        ''' <summary>
        ''' The value is a bare host name without a scheme, e.g. the default api.vk.com. Because it
        ''' is user-scoped it can be changed and kept per user at run time. An application-scoped
        ''' setting would be read-only at run time.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("api.vk.com")>
        Public Property domainApi() As String
            Get
                Return CType(Me("domainApi"), String)
            End Get
            Set
                Me("domainApi") = Value
            End Set
        End Property

        ''' <summary>
        ''' The same rules as domainApi apply: a bare host name with no scheme, kept per user. Its
        ''' default is the OAuth host rather than the API host.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("oauth.vk.com")>
        Public Property domainOAuth() As String
            Get
                Return CType(Me("domainOAuth"), String)
            End Get
            Set
                Me("domainOAuth") = Value
            End Set
        End Property

        ''' <summary>
        ''' For Boolean settings, the default text "False" passes through the type's converter and
        ''' becomes False. The getter therefore only unboxes a Boolean that is already stored and
        ''' never compares strings.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property PermanentOnline() As Boolean
            Get
                Return CType(Me("PermanentOnline"), Boolean)
            End Get
            Set
                Me("PermanentOnline") = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text and handed back as an Integer, with "0" as the default. The setter checks
        ''' no range, so any Integer is accepted and kept; a caller that supports only some modes
        ''' must check the value itself.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ProxyMode() As Integer
            Get
                Return CType(Me("ProxyMode"), Integer)
            End Get
            Set
                Me("ProxyMode") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ProxyAdress() As String
            Get
                Return CType(Me("ProxyAdress"), String)
            End Get
            Set
                Me("ProxyAdress") = Value
            End Set
        End Property

        ''' <summary>
        ''' The port is a String like the address, login and password, not a number. A caller that
        ''' needs it as a number must parse it, and an empty or non-numeric value is not rejected
        ''' when it is assigned here.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ProxyPort() As String
            Get
                Return CType(Me("ProxyPort"), String)
            End Get
            Set
                Me("ProxyPort") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ProxyLogin() As String
            Get
                Return CType(Me("ProxyLogin"), String)
            End Get
            Set
                Me("ProxyLogin") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ProxyPassword() As String
            Get
                Return CType(Me("ProxyPassword"), String)
            End Get
            Set
                Me("ProxyPassword") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property TorInstalled() As Boolean
            Get
                Return CType(Me("TorInstalled"), Boolean)
            End Get
            Set
                Me("TorInstalled") = Value
            End Set
        End Property

        ''' <summary>
        ''' UpdateTheme takes Theme Mod 2 to choose colours. Values 0 and 2 leave 0 and use the
        ''' light dsColor… settings; 1 and 3 leave 1 and use the …Dark ones. In Visual Basic, -1 Mod
        ''' 2 is -1, not 1, so a negative odd value gets the light colours.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property Theme() As Integer
            Get
                Return CType(Me("Theme"), Integer)
            End Get
            Set
                Me("Theme") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property RoundAvatars() As Boolean
            Get
                Return CType(Me("RoundAvatars"), Boolean)
            End Get
            Set
                Me("RoundAvatars") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property IsMediaKey() As Boolean
            Get
                Return CType(Me("IsMediaKey"), Boolean)
            End Get
            Set
                Me("IsMediaKey") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("2")>
        Public Property NotificationAligment() As Integer
            Get
                Return CType(Me("NotificationAligment"), Integer)
            End Get
            Set
                Me("NotificationAligment") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ActiveScreen() As Integer
            Get
                Return CType(Me("ActiveScreen"), Integer)
            End Get
            Set
                Me("ActiveScreen") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property OnlyFavorite() As Boolean
            Get
                Return CType(Me("OnlyFavorite"), Boolean)
            End Get
            Set
                Me("OnlyFavorite") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SendSuccessfullyNotify() As Boolean
            Get
                Return CType(Me("SendSuccessfullyNotify"), Boolean)
            End Get
            Set
                Me("SendSuccessfullyNotify") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Notification30() As Boolean
            Get
                Return CType(Me("Notification30"), Boolean)
            End Get
            Set
                Me("Notification30") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Notification31() As Boolean
            Get
                Return CType(Me("Notification31"), Boolean)
            End Get
            Set
                Me("Notification31") = Value
            End Set
        End Property

        ''' <summary>
        ''' The flag for a notification type is the setting "Notification" followed by the enum
        ''' value's number. For example, MessageAddChat = 40 gives Notification40 and FriendOffline
        ''' = 9 gives Notification9. Renaming one of these properties breaks that lookup by string,
        ''' not the build. A new NotificationType value needs both a NotificationN and an NColorN
        ''' setting.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification3() As Boolean
            Get
                Return CType(Me("Notification3"), Boolean)
            End Get
            Set
                Me("Notification3") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification4() As Boolean
            Get
                Return CType(Me("Notification4"), Boolean)
            End Get
            Set
                Me("Notification4") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification40() As Boolean
            Get
                Return CType(Me("Notification40"), Boolean)
            End Get
            Set
                Me("Notification40") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification41() As Boolean
            Get
                Return CType(Me("Notification41"), Boolean)
            End Get
            Set
                Me("Notification41") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification8() As Boolean
            Get
                Return CType(Me("Notification8"), Boolean)
            End Get
            Set
                Me("Notification8") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification9() As Boolean
            Get
                Return CType(Me("Notification9"), Boolean)
            End Get
            Set
                Me("Notification9") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification61() As Boolean
            Get
                Return CType(Me("Notification61"), Boolean)
            End Get
            Set
                Me("Notification61") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Notification62() As Boolean
            Get
                Return CType(Me("Notification62"), Boolean)
            End Get
            Set
                Me("Notification62") = Value
            End Set
        End Property

        ''' <summary>
        ''' The colours are strings in #AARRGGBB form. "#FFB03A2E" has alpha FF, which is fully
        ''' opaque, followed by red B0, green 3A and blue 2E. The pair for type N is found by name
        ''' like its flag: MessageDelete = 3 gives NColor3.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FFB03A2E")>
        Public Property NColor3() As String
            Get
                Return CType(Me("NColor3"), String)
            End Get
            Set
                Me("NColor3") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF2A5885")>
        Public Property NColor4() As String
            Get
                Return CType(Me("NColor4"), String)
            End Get
            Set
                Me("NColor4") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF4A76A8")>
        Public Property NColor40() As String
            Get
                Return CType(Me("NColor40"), String)
            End Get
            Set
                Me("NColor40") = Value
            End Set
        End Property

        ''' <summary>
        ''' NColor41 and NColor8 have the same default text, but they are separate settings.
        ''' Changing one leaves the other as it is.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF4BB34B")>
        Public Property NColor41() As String
            Get
                Return CType(Me("NColor41"), String)
            End Get
            Set
                Me("NColor41") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF4BB34B")>
        Public Property NColor8() As String
            Get
                Return CType(Me("NColor8"), String)
            End Get
            Set
                Me("NColor8") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF818C99")>
        Public Property NColor9() As String
            Get
                Return CType(Me("NColor9"), String)
            End Get
            Set
                Me("NColor9") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FFE64646")>
        Public Property NColor61() As String
            Get
                Return CType(Me("NColor61"), String)
            End Get
            Set
                Me("NColor61") = Value
            End Set
        End Property

        ''' <summary>
        ''' Like the other NColor values, this string is plain text to the settings system. Nothing
        ''' here checks that it is a readable colour; that is found out only when the string is
        ''' converted.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF9B59B6")>
        Public Property NColor62() As String
            Get
                Return CType(Me("NColor62"), String)
            End Get
            Set
                Me("NColor62") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Voice() As String
            Get
                Return CType(Me("Voice"), String)
            End Get
            Set
                Me("Voice") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property isButton() As Boolean
            Get
                Return CType(Me("isButton"), Boolean)
            End Get
            Set
                Me("isButton") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property dsAvatar() As Boolean
            Get
                Return CType(Me("dsAvatar"), Boolean)
            End Get
            Set
                Me("dsAvatar") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property dsAvatarOut() As Boolean
            Get
                Return CType(Me("dsAvatarOut"), Boolean)
            End Get
            Set
                Me("dsAvatarOut") = Value
            End Set
        End Property

        ''' <summary>
        ''' UpdateTheme reads dsColor, dsFontColor, dsColorOut and dsFontColorOut through the
        ''' indexer by these exact names. It turns each one into a SolidColorBrush and puts it in
        ''' the application resources under the same name. The strings must be accepted by
        ''' ColorConverter.ConvertFromString, which also takes named colours such as "White";
        ''' anything else throws in UpdateTheme.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>
        Public Property dsColor() As String
            Get
                Return CType(Me("dsColor"), String)
            End Get
            Set
                Me("dsColor") = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the text colour of incoming messages in the light themes. UpdateTheme stores it
        ''' as the dsFontColor resource, and setting the value has no effect on screen until
        ''' UpdateTheme runs again.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF000000")>
        Public Property dsFontColor() As String
            Get
                Return CType(Me("dsFontColor"), String)
            End Get
            Set
                Me("dsFontColor") = Value
            End Set
        End Property

        ''' <summary>
        ''' The background for sent messages, the Out pair of dsColor. In a light theme UpdateTheme
        ''' stores it unchanged as the dsColorOut resource.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FFDCE6F0")>
        Public Property dsColorOut() As String
            Get
                Return CType(Me("dsColorOut"), String)
            End Get
            Set
                Me("dsColorOut") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF000000")>
        Public Property dsFontColorOut() As String
            Get
                Return CType(Me("dsFontColorOut"), String)
            End Get
            Set
                Me("dsFontColorOut") = Value
            End Set
        End Property

        ''' <summary>
        ''' UpdateTheme finds each dark setting by adding "Dark" to the light name. With Theme 1 it
        ''' reads dsColorDark, "#FF2B2B2B" by default, and stores it under the resource name
        ''' dsColor, not dsColorDark. Each of the four light names therefore needs a …Dark twin, or
        ''' a dark theme fails with SettingsPropertyNotFoundException.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF2B2B2B")>
        Public Property dsColorDark() As String
            Get
                Return CType(Me("dsColorDark"), String)
            End Get
            Set
                Me("dsColorDark") = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the dark twin of dsFontColor. Its default white text sits on the dark
        ''' dsColorDark background, and it takes the dsFontColor resource in themes 1 and 3.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>
        Public Property dsFontColorDark() As String
            Get
                Return CType(Me("dsFontColorDark"), String)
            End Get
            Set
                Me("dsFontColorDark") = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the dark twin of dsColorOut. In themes 1 and 3 UpdateTheme writes it into the
        ''' dsColorOut resource, replacing the light value written for themes 0 and 2.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FF3D4B5C")>
        Public Property dsColorOutDark() As String
            Get
                Return CType(Me("dsColorOutDark"), String)
            End Get
            Set
                Me("dsColorOutDark") = Value
            End Set
        End Property

        ''' <summary>
        ''' The last of the four dark colours. If it is renamed or removed, UpdateTheme throws for
        ''' odd themes even though light themes keep working.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>
        Public Property dsFontColorOutDark() As String
            Get
                Return CType(Me("dsFontColorOutDark"), String)
            End Get
            Set
                Me("dsFontColorOutDark") = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores whatever it is given and does no comparison. Keeping a best score
        ''' means the caller must check that the new score is higher before assigning it, or a lower
        ''' score would overwrite the record.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property BestScore2048() As Integer
            Get
                Return CType(Me("BestScore2048"), Integer)
            End Get
            Set
                Me("BestScore2048") = Value
            End Set
        End Property
    End Class
End Namespace
