Namespace My

    ''' <summary>
    ''' The web addresses the code calls and the One DC account. Their defaults are the services' own
    ''' addresses and account; the program's config (welvoLia.settings.config) can change them.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.floraathome.nl/v2.0")>
        Public ReadOnly Property FloraAtHomeUrl() As String
            Get
                Return CType(Me("FloraAtHomeUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://abcmarketplaceapi.azurewebsites.net")>
        Public ReadOnly Property TalraVanUrl() As String
            Get
                Return CType(Me("TalraVanUrl"), String)
            End Get
        End Property

        ''' <summary>{0} stands for the platform name.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.{0}.marketplace-hub.example")>
        Public ReadOnly Property MarktplatzHubUrl() As String
            Get
                Return CType(Me("MarktplatzHubUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.shopsync-service.example")>
        Public ReadOnly Property ShopsyncUrl() As String
            Get
                Return CType(Me("ShopsyncUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("test@testshop.example")>
        Public ReadOnly Property OneDCEmail() As String
            Get
                Return CType(Me("OneDCEmail"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("123456789")>
        Public ReadOnly Property OneDCApiKey() As String
            Get
                Return CType(Me("OneDCApiKey"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.welvoLia.My.MySettings
            Get
                Return Global.welvoLia.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
