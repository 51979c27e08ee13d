Namespace My
    ' User settings read through My.Settings: the chosen interface language ("Default" until the
    ' splash maps the Windows culture) and the folder where log files are stored.
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("Default")>
        Public Property Language() As String
            Get
                Return CType(Me("Language"), String)
            End Get
            Set(value As String)
                Me("Language") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("")>
        Public Property LogDirectory() As String
            Get
                Return CType(Me("LogDirectory"), String)
            End Get
            Set(value As String)
                Me("LogDirectory") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Pro_Tech_for_windows.My.MySettings
            Get
                Return Global.Pro_Tech_for_windows.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
