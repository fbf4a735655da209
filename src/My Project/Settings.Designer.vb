Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>The database that the window connects to, on this machine's server.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("datadoctor")>
        Public ReadOnly Property ConnectionDataDoctor() As String
            Get
                Return CType(Me("ConnectionDataDoctor"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Datadoctor.My.MySettings
            Get
                Return Global.Datadoctor.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
