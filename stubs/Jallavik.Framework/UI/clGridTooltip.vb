' Stand-in for the framework's clGridTooltip, the tool tip of its grids: the program only imports the type.
Namespace Jallavik.Framework.UI

    Public Class clGridTooltip
        Inherits ToolTip
    End Class

End Namespace
