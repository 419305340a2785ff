' Stand-in for the maker's framework: the setting that keeps the framework's default theme.
Namespace Jallavik.Framework.App

    Partial Public NotInheritable Class FrameworkSettings

        <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("")> _
        Public Property Theme() As String
            Get
                Return CStr(Me("Theme"))
            End Get
            Set(ByVal value As String)
                Me("Theme") = value
            End Set
        End Property

    End Class

End Namespace
