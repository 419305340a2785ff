Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' Profilo di file sharing: cartella condivisa (vuota = nessun profilo) e cartella documenti.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' User-scoped with an empty default, so the getter returns an empty string until a value
        ''' is set for the current user; the setter changes the in-memory value, which lasts across
        ''' runs only once the settings are saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FileSharingCartella() As String
            Get
                ' The indexer returns Object, and Option Strict On requires this explicit CType to
                ' String.
                Return CType(Me("FileSharingCartella"), String)
            End Get
            Set(ByVal value As String)
                Me("FileSharingCartella") = value
            End Set
        End Property

        ''' <summary>
        ''' Same storage rules as FileSharingCartella: user scope and an empty string by default,
        ''' kept under its own key "FileSharingDocumenti".
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FileSharingDocumenti() As String
            Get
                Return CType(Me("FileSharingDocumenti"), String)
            End Get
            Set(ByVal value As String)
                Me("FileSharingDocumenti") = value
            End Set
        End Property
    End Class

End Namespace
