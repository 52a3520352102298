'------------------------------------------------------------------------------
' The example's settings (My.Settings), read from App.config: where the database is, who the
' user is, and the language.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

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

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1,14330")>
        Public ReadOnly Property SqlServer() As String
            Get
                Return CType(Me("SqlServer"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("MC")>
        Public ReadOnly Property Database() As String
            Get
                Return CType(Me("Database"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("sa")>
        Public ReadOnly Property Login() As String
            Get
                Return CType(Me("Login"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("StandIn#1")>
        Public ReadOnly Property Password() As String
            Get
                Return CType(Me("Password"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public ReadOnly Property UserCode() As Integer
            Get
                Return CType(Me("UserCode"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Admin")>
        Public ReadOnly Property UserName() As String
            Get
                Return CType(Me("UserName"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("English")>
        Public ReadOnly Property Language() As String
            Get
                Return CType(Me("Language"), String)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.ActionsLogExample.My.MySettings
            Get
                Return Global.ActionsLogExample.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
