Namespace My
    ' The two settings the code reads, application-scoped in app.config (PririVio.exe.config).
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        <Global.System.Configuration.ApplicationScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("Data Source=localhost,1433;Initial Catalog=GRC;User ID=grc;Password=grc")>
        Public ReadOnly Property DBConn() As String
            Get
                Return CType(Me("DBConn"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("/tmp/GRC-Export/")>
        Public ReadOnly Property Data_Export_Path() As String
            Get
                Return CType(Me("Data_Export_Path"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.PririVio.My.MySettings
            Get
                Return Global.PririVio.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
