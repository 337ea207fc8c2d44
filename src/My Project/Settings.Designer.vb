Namespace My

    ''' <summary>
    ''' The user's saved choices: the COM port and the baud rate of the last successful run.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("9600")> _
        Public Property BaudRate() As String
            Get
                Return CType(Me("BaudRate"), String)
            End Get
            Set(ByVal value As String)
                Me("BaudRate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ComPort() As String
            Get
                Return CType(Me("ComPort"), String)
            End Get
            Set(ByVal value As String)
                Me("ComPort") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.WireWiz.My.MySettings
            Get
                Return Global.WireWiz.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
