Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' Impostazioni del programma (My Project\Settings.settings).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property UtenteDS() As String
            Get
                Return CType(Me("UtenteDS"), String)
            End Get
            Set(ByVal value As String)
                Me("UtenteDS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property DirettivaDS() As String
            Get
                Return CType(Me("DirettivaDS"), String)
            End Get
            Set(ByVal value As String)
                Me("DirettivaDS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property SearchTimerRefresh() As Boolean
            Get
                Return CType(Me("SearchTimerRefresh"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SearchTimerRefresh") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property frmArchivioShowFilter() As Boolean
            Get
                Return CType(Me("frmArchivioShowFilter"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("frmArchivioShowFilter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property frmArchivioGroupAziende() As Boolean
            Get
                Return CType(Me("frmArchivioGroupAziende"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("frmArchivioGroupAziende") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property frmArchivioGroupProgetti() As Boolean
            Get
                Return CType(Me("frmArchivioGroupProgetti"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("frmArchivioGroupProgetti") = value
            End Set
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Jallavik.Macchine.My.MySettings
            Get
                Return Global.Jallavik.Macchine.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
