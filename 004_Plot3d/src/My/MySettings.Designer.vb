Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGenerated()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ChannelX() As Integer
            Get
                Return CType(Me("ChannelX"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ChannelX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property ChannelY() As Integer
            Get
                Return CType(Me("ChannelY"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ChannelY") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("2")>
        Public Property ChannelZ() As Integer
            Get
                Return CType(Me("ChannelZ"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ChannelZ") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property ParX() As Integer
            Get
                Return CType(Me("ParX"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ParX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property ParY() As Integer
            Get
                Return CType(Me("ParY"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ParY") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property ParZ() As Integer
            Get
                Return CType(Me("ParZ"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ParZ") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DrawBackground() As Boolean
            Get
                Return CType(Me("DrawBackground"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DrawBackground") = value
            End Set
        End Property

    End Class

    <HideModuleName(), DebuggerNonUserCode()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property

    End Module

End Namespace
