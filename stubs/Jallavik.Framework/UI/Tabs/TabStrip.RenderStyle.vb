' Stand-in for the maker's framework (Jallavik.Framework.UI.Tabs.TabStrip): the rendering style the
' export form's designer sets, the ToolStrip's own RenderMode.
Namespace Jallavik.Framework.UI.Tabs

    Partial Public Class TabStrip

        Public Property RenderStyle() As ToolStripRenderMode
            Get
                Return RenderMode
            End Get
            Set(ByVal value As ToolStripRenderMode)
                RenderMode = value
            End Set
        End Property

    End Class

End Namespace
