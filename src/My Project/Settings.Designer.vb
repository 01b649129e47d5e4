' The class of Settings.settings, kept by hand: the build does not generate it.
Namespace My

    ''' <summary>
    ''' The user-scoped settings, saved per user by Save().
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UseSound() As Boolean
            Get
                Return CType(Me("UseSound"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseSound") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property TrumpSet() As Integer
            Get
                Return CType(Me("TrumpSet"), Integer)
            End Get
            Set(value As Integer)
                Me("TrumpSet") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property FirstRun() As Boolean
            Get
                Return CType(Me("FirstRun"), Boolean)
            End Get
            Set(value As Boolean)
                Me("FirstRun") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("100")>
        Public Property Points2Win() As Integer
            Get
                Return CType(Me("Points2Win"), Integer)
            End Get
            Set(value As Integer)
                Me("Points2Win") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty

        ''' <summary>
        ''' My.Settings
        ''' </summary>
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
