' Stand-in for the docking library's skin classes: they only hold the colours and fonts the designer sets.
Namespace Jallavik.Framework.UI.Docking

    ''' <summary>
    ''' Holds only colour, font and gradient-mode settings with system defaults. None of these
    ''' classes paints anything with them.
    ''' </summary>
    Public Class DockPanelSkin
        Public Property AutoHideStripSkin As New AutoHideStripSkin
        Public Property DockPaneStripSkin As New DockPaneStripSkin
    End Class

    Public Class AutoHideStripSkin
        Public Property DockStripGradient As New DockPanelGradient
        Public Property TabGradient As New TabGradient
        Public Property TextFont As Font = SystemFonts.MenuFont
    End Class

    Public Class DockPaneStripSkin
        Public Property DocumentGradient As New DockPaneStripGradient
        Public Property ToolWindowGradient As New DockPaneStripToolWindowGradient
        Public Property TextFont As Font = SystemFonts.MenuFont
    End Class

    Public Class DockPanelGradient
        Public Property StartColor As Color = SystemColors.Control
        Public Property EndColor As Color = SystemColors.Control
    End Class

    Public Class TabGradient
        Inherits DockPanelGradient
        Public Property TextColor As Color = SystemColors.ControlText
        Public Property LinearGradientMode As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
    End Class

    Public Class DockPaneStripGradient
        Public Property ActiveTabGradient As New TabGradient
        Public Property InactiveTabGradient As New TabGradient
        Public Property DockStripGradient As New DockPanelGradient
    End Class

    Public Class DockPaneStripToolWindowGradient
        Inherits DockPaneStripGradient
        Public Property ActiveCaptionGradient As New TabGradient
        Public Property InactiveCaptionGradient As New TabGradient
    End Class

End Namespace
