' Stand-in for the maker's framework: the settings it keeps for the program (user.config).
Imports System.Configuration

Namespace Jallavik.Framework.App

    Partial Public NotInheritable Class FrameworkSettings
        Inherits ApplicationSettingsBase

        Private Shared defaultInstance As FrameworkSettings = CType(Synchronized(New FrameworkSettings()), FrameworkSettings)

        Public Shared ReadOnly Property [Default]() As FrameworkSettings
            Get
                Return defaultInstance
            End Get
        End Property

        <UserScopedSetting(), DefaultSettingValue("localhost")> _
        Public Property Server() As String
            Get
                Return CStr(Me("Server"))
            End Get
            Set(ByVal value As String)
                Me("Server") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("14330")> _
        Public Property Port() As Integer
            Get
                Return CInt(Me("Port"))
            End Get
            Set(ByVal value As Integer)
                Me("Port") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("cemfu")> _
        Public Property Database() As String
            Get
                Return CStr(Me("Database"))
            End Get
            Set(ByVal value As String)
                Me("Database") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("it")> _
        Public Property Localisation() As String
            Get
                Return CStr(Me("Localisation"))
            End Get
            Set(ByVal value As String)
                Me("Localisation") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("True")> _
        Public Property AutoUpdateServiceEnabled() As Boolean
            Get
                Return CBool(Me("AutoUpdateServiceEnabled"))
            End Get
            Set(ByVal value As Boolean)
                Me("AutoUpdateServiceEnabled") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property AutoUpdateServiceBlockedReason() As String
            Get
                Return CStr(Me("AutoUpdateServiceBlockedReason"))
            End Get
            Set(ByVal value As String)
                Me("AutoUpdateServiceBlockedReason") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property ProxyAddress() As String
            Get
                Return CStr(Me("ProxyAddress"))
            End Get
            Set(ByVal value As String)
                Me("ProxyAddress") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("8080")> _
        Public Property ProxyPort() As Integer
            Get
                Return CInt(Me("ProxyPort"))
            End Get
            Set(ByVal value As Integer)
                Me("ProxyPort") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property ProxyUser() As String
            Get
                Return CStr(Me("ProxyUser"))
            End Get
            Set(ByVal value As String)
                Me("ProxyUser") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property ProxyPassword() As String
            Get
                Return CStr(Me("ProxyPassword"))
            End Get
            Set(ByVal value As String)
                Me("ProxyPassword") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property DemoStartTimeStamp() As String
            Get
                Return CStr(Me("DemoStartTimeStamp"))
            End Get
            Set(ByVal value As String)
                Me("DemoStartTimeStamp") = value
            End Set
        End Property

    End Class

End Namespace
