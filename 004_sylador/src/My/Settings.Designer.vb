Namespace My

    Partial Friend NotInheritable Class MySettings

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("(local)\JTLWAWI")>
        Public ReadOnly Property DatenbankServer() As String
            Get
                Return CType(Me("DatenbankServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("eazybusiness")>
        Public ReadOnly Property Datenbank() As String
            Get
                Return CType(Me("Datenbank"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("sa")>
        Public ReadOnly Property DatenbankBenutzer() As String
            Get
                Return CType(Me("DatenbankBenutzer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public ReadOnly Property DatenbankPasswort() As String
            Get
                Return CType(Me("DatenbankPasswort"), String)
            End Get
        End Property
    End Class
End Namespace
