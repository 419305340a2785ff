' Stand-in for the maker's framework (Jallavik.Framework.App.BaseApp): the theme manager of the application.
Imports Jallavik.Framework.UI

Namespace Jallavik.Framework.App

    Partial Public Class BaseApp

        Private mThemeMan As clThemeManager

        Public ReadOnly Property ThemeMan() As clThemeManager
            Get
                If mThemeMan Is Nothing Then mThemeMan = New clThemeManager()
                Return mThemeMan
            End Get
        End Property

    End Class

End Namespace
