Namespace My
    ''' <summary>The program's settings, read from its .config file (App.config).</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>The SQL login of cloud mode, where no Datahost.xml names it.</summary>
        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public ReadOnly Property SqlUserID() As String
            Get
                Return CType(Me("SqlUserID"), String)
            End Get
        End Property

        ''' <summary>The password of the SQL login.</summary>
        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public ReadOnly Property SqlPassword() As String
            Get
                Return CType(Me("SqlPassword"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
