' Stand-in for the maker's framework (Jallavik.Framework.IFWin, Jallavik.Framework.App.IAppWinStyle):
' the windows that take the application's style; TitleControls are painted as the title bar.
Namespace Jallavik.Framework

    Public Interface IFWin

        ReadOnly Property TitleControls() As Control()

    End Interface

End Namespace

Namespace Jallavik.Framework.App

    Public Interface IAppWinStyle
        Inherits IFWin

    End Interface

End Namespace
