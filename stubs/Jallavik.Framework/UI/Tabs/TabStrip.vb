' Stand-in for the framework's tab strip (Jallavik.Framework.UI.Tabs): a ToolStrip whose buttons act as tabs,
' one selected at a time, drawn with the selected tab's font and colours.
Namespace Jallavik.Framework.UI.Tabs

    Public Class SelectedTabChangedEventArgs
        Inherits EventArgs
    End Class

    Partial Public Class TabStrip
        Inherits ToolStrip

        Private mSelectedTab As TabStripButton

        Public Sub New()
            MyBase.New()
        End Sub

        Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As SelectedTabChangedEventArgs)

        ''' <summary>
        ''' Le linguette disegnate rovesciate (strip sotto il contenuto).
        ''' </summary>
        Public Property FlipButtons As Boolean
        Public Property UseVisualStyles As Boolean

        Public Property SelectedTab As TabStripButton
            Get
                Return mSelectedTab
            End Get
            Set(ByVal value As TabStripButton)
                If value Is mSelectedTab Then Return
                mSelectedTab = value
                For Each b As ToolStripItem In Items
                    If TypeOf b Is TabStripButton Then DirectCast(b, TabStripButton).IsSelected = (b Is value)
                Next
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs)
            End Set
        End Property

        Protected Overrides Sub OnItemClicked(ByVal e As ToolStripItemClickedEventArgs)
            If TypeOf e.ClickedItem Is TabStripButton Then SelectedTab = DirectCast(e.ClickedItem, TabStripButton)
            MyBase.OnItemClicked(e)
        End Sub

    End Class

    Public Class TabStripButton
        Inherits ToolStripButton

        Private mIsSelected As Boolean

        Public Property HotTextColor As Color = SystemColors.ControlText
        Public Property SelectedTextColor As Color = SystemColors.ControlText
        Public Property SelectedFont As Font

        Public Property IsSelected As Boolean
            Get
                Return mIsSelected
            End Get
            Set(ByVal value As Boolean)
                mIsSelected = value
                Checked = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Disegna la linguetta: aperta verso il contenuto (in basso, o in alto con FlipButtons), con gli stili visivi se
        ''' la striscia li usa e il sistema li ha.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim ts As TabStrip = TryCast(Owner, TabStrip)
            Dim boFlip As Boolean = ts IsNot Nothing AndAlso ts.FlipButtons
            Dim fnt As Font = If(mIsSelected AndAlso SelectedFont IsNot Nothing, SelectedFont, Font)
            Dim col As Color = If(mIsSelected, SelectedTextColor, If(Selected, HotTextColor, ForeColor))
            Dim r As New Rectangle(Point.Empty, Size)
            If ts IsNot Nothing AndAlso ts.UseVisualStyles AndAlso TabRenderer.IsSupported AndAlso Not boFlip Then
                TabRenderer.DrawTabItem(e.Graphics, r, If(mIsSelected, VisualStyles.TabItemState.Selected, If(Selected, VisualStyles.TabItemState.Hot, VisualStyles.TabItemState.Normal)))
            Else
                Using b As New SolidBrush(If(mIsSelected, SystemColors.Window, SystemColors.Control))
                    e.Graphics.FillRectangle(b, r)
                End Using
                e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, 0, r.Bottom)
                e.Graphics.DrawLine(SystemPens.ControlDark, r.Right - 1, 0, r.Right - 1, r.Bottom)
                If boFlip Then
                    e.Graphics.DrawLine(SystemPens.ControlDark, 0, r.Bottom - 1, r.Right, r.Bottom - 1)
                    If Not mIsSelected Then e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, r.Right, 0)
                Else
                    e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, r.Right, 0)
                    If Not mIsSelected Then e.Graphics.DrawLine(SystemPens.ControlDark, 0, r.Bottom - 1, r.Right, r.Bottom - 1)
                End If
            End If
            TextRenderer.DrawText(e.Graphics, Text, fnt, r, col, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub

    End Class

End Namespace
