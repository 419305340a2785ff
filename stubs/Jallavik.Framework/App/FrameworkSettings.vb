' Stand-in for the maker's framework: the settings it keeps for the program (user.config).
Imports System.Configuration

Namespace Jallavik.Framework.App

    Public NotInheritable Class FrameworkSettings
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

    End Class

End Namespace
