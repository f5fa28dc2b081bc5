Namespace My
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastBoot() As String
            Get
                Return CType(Me("LastBoot"), String)
            End Get
            Set
                Me("LastBoot") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ProxyEnabled() As Boolean
            Get
                Return CType(Me("ProxyEnabled"), Boolean)
            End Get
            Set
                Me("ProxyEnabled") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ProxyServer() As String
            Get
                Return CType(Me("ProxyServer"), String)
            End Get
            Set
                Me("ProxyServer") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ProxyPort() As Integer
            Get
                Return CType(Me("ProxyPort"), Integer)
            End Get
            Set
                Me("ProxyPort") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property MyMapProvider() As Integer
            Get
                Return CType(Me("MyMapProvider"), Integer)
            End Get
            Set
                Me("MyMapProvider") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property MyMapType() As Integer
            Get
                Return CType(Me("MyMapType"), Integer)
            End Get
            Set
                Me("MyMapType") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.SelviBex.My.MySettings
            Get
                Return Global.SelviBex.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
