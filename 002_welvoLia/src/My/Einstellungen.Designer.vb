Namespace My

    ''' <summary>
    ''' The web addresses the code calls. Their defaults are the services' own addresses; the
    ''' program's config (welvoLia.settings.config) can point them elsewhere.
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
