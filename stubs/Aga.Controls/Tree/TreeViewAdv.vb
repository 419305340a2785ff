' Stand-in for Aga.Controls.Tree.TreeViewAdv: a tree with columns that reads its nodes from an
' ITreeModel (children read when a node is first expanded, kept in step with the model's change
' events) and draws each row with the node controls of each column.
Imports System.Collections.ObjectModel
Imports Aga.Controls.Tree.NodeControls

Namespace Aga.Controls.Tree

    Public Class TreeViewAdv
        Inherits Control

        Public Class TreeColumnCollection
            Inherits Collection(Of TreeColumn)
            Private ReadOnly mOwner As TreeViewAdv
            Friend Sub New(ByVal owner As TreeViewAdv)
                mOwner = owner
            End Sub
            Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TreeColumn)
                item.Owner = mOwner
                MyBase.InsertItem(index, item)
                mOwner.Invalidate()
            End Sub
        End Class

        Public Class NodeControlsCollection
            Inherits Collection(Of NodeControl)
            Private ReadOnly mOwner As TreeViewAdv
            Friend Sub New(ByVal owner As TreeViewAdv)
                mOwner = owner
            End Sub
            Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As NodeControl)
                item.Parent = mOwner
                MyBase.InsertItem(index, item)
                mOwner.Invalidate()
            End Sub
        End Class

        Private mModel As ITreeModel
        Private mRoot As TreeNodeAdv
        Private mSelected As TreeNodeAdv
        Private ReadOnly mRows As New List(Of TreeNodeAdv)
        Private mUpdate As Integer
        Private ReadOnly mScroll As New VScrollBar()
        Private mBorderStyle As BorderStyle = BorderStyle.FixedSingle

        Public Event Expanding As EventHandler(Of TreeViewAdvEventArgs)
        Public Event Expanded As EventHandler(Of TreeViewAdvEventArgs)
        Public Event SelectionChanged As EventHandler
        Public Event NodeMouseDoubleClick As EventHandler(Of TreeNodeAdvMouseEventArgs)
        Public Event DrawControl As EventHandler(Of DrawEventArgs)
        Public Event RowDraw As EventHandler(Of TreeViewRowDrawEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            Columns = New TreeColumnCollection(Me)
            NodeControls = New NodeControlsCollection(Me)
            BackColor = SystemColors.Window
            mScroll.Dock = DockStyle.Right
            mScroll.Visible = False
            AddHandler mScroll.ValueChanged, Sub() Invalidate()
            Controls.Add(mScroll)
            priReadRoot()
        End Sub

#Region " Properties "
        Public ReadOnly Property Columns() As TreeColumnCollection
        Public ReadOnly Property NodeControls() As NodeControlsCollection
        ''' <summary>
        ''' This stub stores LoadOnDemand but never reads it, so children are read only when a node
        ''' is first expanded, whatever its value; the library reads the whole model up front when
        ''' it is False.
        ''' </summary>
        Public Property LoadOnDemand() As Boolean
        Public Property UseColumns() As Boolean
        ''' <summary>
        ''' ShowNodeToolTips and DefaultToolTipProvider are stored but never read here, so this stub
        ''' shows no node tooltips, unlike the library.
        ''' </summary>
        Public Property ShowNodeToolTips() As Boolean
        Public Property DefaultToolTipProvider() As Object
        Public Property DragDropMarkColor() As Color = Color.Black
        Public Property LineColor() As Color = SystemColors.ControlDark
        Public Property RowHeight() As Integer = 16
        Public Property Indent() As Integer = 19
        Public Property ColumnHeaderHeight() As Integer = 20

        Public Property BorderStyle() As BorderStyle
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                mBorderStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>No horizontal scrolling: the columns start at the left edge.</summary>
        Public ReadOnly Property OffsetX() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Root() As TreeNodeAdv
            Get
                Return mRoot
            End Get
        End Property

        Public Property Model() As ITreeModel
            Get
                Return mModel
            End Get
            Set(ByVal value As ITreeModel)
                If value Is mModel Then Return
                If mModel IsNot Nothing Then
                    RemoveHandler mModel.NodesInserted, AddressOf priNodesInserted
                    RemoveHandler mModel.NodesRemoved, AddressOf priNodesRemoved
                    RemoveHandler mModel.NodesChanged, AddressOf priNodesChanged
                    RemoveHandler mModel.StructureChanged, AddressOf priStructureChanged
                End If
                mModel = value
                If mModel IsNot Nothing Then
                    AddHandler mModel.NodesInserted, AddressOf priNodesInserted
                    AddHandler mModel.NodesRemoved, AddressOf priNodesRemoved
                    AddHandler mModel.NodesChanged, AddressOf priNodesChanged
                    AddHandler mModel.StructureChanged, AddressOf priStructureChanged
                End If
                priReadRoot()
            End Set
        End Property

        Public Property SelectedNode() As TreeNodeAdv
            Get
                Return mSelected
            End Get
            Set(ByVal value As TreeNodeAdv)
                If value Is mSelected Then Return
                mSelected = value
                Invalidate()
                RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End Set
        End Property
#End Region

#Region " Nodes "
        Public Sub BeginUpdate()
            mUpdate += 1
        End Sub

        Public Sub EndUpdate()
            If mUpdate > 0 Then mUpdate -= 1
            If mUpdate = 0 Then priRefresh()
        End Sub

        Public Function GetPath(ByVal node As TreeNodeAdv) As TreePath
            Dim lst As New List(Of Object)
            While node IsNot Nothing AndAlso node IsNot mRoot
                lst.Insert(0, node.Tag)
                node = node.Parent
            End While
            Return New TreePath(lst.ToArray())
        End Function

        ''' <summary>The node shown for a model path, if its branch has been read.</summary>
        Public Function FindNode(ByVal path As TreePath) As TreeNodeAdv
            Dim node As TreeNodeAdv = mRoot
            For Each obj As Object In path.FullPath
                Dim found As TreeNodeAdv = Nothing
                For Each child As TreeNodeAdv In node.Nodes
                    If child.Tag Is obj OrElse (child.Tag IsNot Nothing AndAlso child.Tag.Equals(obj)) Then
                        found = child
                        Exit For
                    End If
                Next
                If found Is Nothing Then Return Nothing
                node = found
            Next
            Return node
        End Function

        Public Sub ExpandAll()
            BeginUpdate()
            For Each n As TreeNodeAdv In New List(Of TreeNodeAdv)(mRoot.Children)
                priExpandAll(n)
            Next
            EndUpdate()
        End Sub

        Private Sub priExpandAll(ByVal node As TreeNodeAdv)
            node.Expand()
            For Each n As TreeNodeAdv In New List(Of TreeNodeAdv)(node.Children)
                priExpandAll(n)
            Next
        End Sub

        ''' <summary>Expands the node's ancestors and scrolls until its row is shown.</summary>
        Public Sub EnsureVisible(ByVal node As TreeNodeAdv)
            If node Is Nothing Then Return
            Dim anc As New List(Of TreeNodeAdv)
            Dim p As TreeNodeAdv = node.Parent
            While p IsNot Nothing AndAlso p IsNot mRoot
                anc.Insert(0, p)
                p = p.Parent
            End While
            For Each a As TreeNodeAdv In anc
                a.Expand()
            Next
            priRefresh()
            Dim idx As Integer = mRows.IndexOf(node)
            If idx < 0 Then Return
            If idx < mScroll.Value Then
                mScroll.Value = idx
            ElseIf idx >= mScroll.Value + priPageRows() Then
                mScroll.Value = Math.Min(mScroll.Maximum, idx - priPageRows() + 1)
            End If
        End Sub

        Friend Sub SetExpanded(ByVal node As TreeNodeAdv, ByVal value As Boolean)
            If value Then
                RaiseEvent Expanding(Me, New TreeViewAdvEventArgs(node))
                If Not node.IsExpandedOnce Then priReadChildren(node)
                node.SetExpanded(True)
                RaiseEvent Expanded(Me, New TreeViewAdvEventArgs(node))
            Else
                ' Collapsing raises no event in this stub, whereas the library raises Collapsing
                ' and Collapsed around it.
                node.SetExpanded(False)
            End If
            priRefresh()
        End Sub

        Private Sub priReadRoot()
            mRoot = New TreeNodeAdv(Me, Nothing)
            mRoot.SetExpanded(True)
            If mModel IsNot Nothing Then priReadChildren(mRoot)
            If mSelected IsNot Nothing Then SelectedNode = Nothing
            priRefresh()
        End Sub

        ''' <summary>
        ''' Reads a node's children from the model. Change events the model raises meanwhile for
        ''' this node are ignored, as the node counts as read only afterwards.
        ''' </summary>
        Private Sub priReadChildren(ByVal node As TreeNodeAdv)
            node.IsExpandedOnce = False
            node.Nodes.Clear()
            If mModel Is Nothing Then Return
            Dim path As TreePath = GetPath(node)
            Dim items As IEnumerable = mModel.GetChildren(path)
            If items IsNot Nothing Then
                For Each obj As Object In items
                    node.Nodes.Add(priNewNode(node, path, obj))
                Next
            End If
            node.IsExpandedOnce = True
        End Sub

        Private Function priNewNode(ByVal parent As TreeNodeAdv, ByVal parentPath As TreePath, ByVal obj As Object) As TreeNodeAdv
            Dim n As New TreeNodeAdv(Me, obj)
            n.Parent = parent
            n.IsLeaf = mModel.IsLeaf(New TreePath(parentPath, obj))
            Return n
        End Function

        Private Function priLoadedNode(ByVal path As TreePath) As TreeNodeAdv
            Dim node As TreeNodeAdv = FindNode(path)
            If node Is Nothing OrElse Not node.IsExpandedOnce Then Return Nothing
            Return node
        End Function

        Private Sub priNodesInserted(ByVal sender As Object, ByVal e As TreeModelEventArgs)
            Dim parent As TreeNodeAdv = priLoadedNode(e.Path)
            If parent Is Nothing Then Return
            For i As Integer = 0 To e.Children.Length - 1
                Dim idx As Integer = Math.Min(e.Indices(i), parent.Nodes.Count)
                parent.Nodes.Insert(idx, priNewNode(parent, e.Path, e.Children(i)))
            Next
            priRefresh()
        End Sub

        Private Sub priNodesRemoved(ByVal sender As Object, ByVal e As TreeModelEventArgs)
            Dim parent As TreeNodeAdv = priLoadedNode(e.Path)
            If parent Is Nothing Then Return
            For Each obj As Object In e.Children
                Dim n As TreeNodeAdv = parent.Nodes.Find(Function(c) c.Tag Is obj)
                If n Is Nothing Then Continue For
                parent.Nodes.Remove(n)
                Dim s As TreeNodeAdv = mSelected
                While s IsNot Nothing AndAlso s IsNot n
                    s = s.Parent
                End While
                If s IsNot Nothing Then SelectedNode = Nothing
            Next
            priRefresh()
        End Sub

        ''' <summary>Asks the model again whether each changed node has children, then repaints.</summary>
        Private Sub priNodesChanged(ByVal sender As Object, ByVal e As TreeModelEventArgs)
            Dim parent As TreeNodeAdv = priLoadedNode(e.Path)
            If parent IsNot Nothing Then
                For Each obj As Object In e.Children
                    Dim n As TreeNodeAdv = parent.Nodes.Find(Function(c) c.Tag Is obj)
                    If n IsNot Nothing Then n.IsLeaf = mModel.IsLeaf(New TreePath(e.Path, obj))
                Next
            End If
            Invalidate()
        End Sub

        Private Sub priStructureChanged(ByVal sender As Object, ByVal e As TreePathEventArgs)
            If e.Path.IsEmpty() Then
                priReadRoot()
            Else
                Dim node As TreeNodeAdv = priLoadedNode(e.Path)
                If node Is Nothing Then Return
                priReadChildren(node)
                priRefresh()
            End If
        End Sub

        ''' <summary>Rebuilds the list of shown rows and the scroll bar.</summary>
        Private Sub priRefresh()
            mRows.Clear()
            priAddRows(mRoot)
            If mRows.Count > 0 AndAlso mRows.Count > priPageRows() Then
                mScroll.Maximum = mRows.Count - 1
                mScroll.LargeChange = Math.Max(1, priPageRows())
                mScroll.Visible = True
            Else
                mScroll.Value = 0
                mScroll.Visible = False
            End If
            If mUpdate = 0 Then Invalidate()
        End Sub

        Private Sub priAddRows(ByVal node As TreeNodeAdv)
            For Each n As TreeNodeAdv In node.Nodes
                mRows.Add(n)
                If n.IsExpanded Then priAddRows(n)
            Next
        End Sub

        Private Function priHeaderHeight() As Integer
            Return If(UseColumns, ColumnHeaderHeight, 0)
        End Function

        Private Function priPageRows() As Integer
            Return Math.Max(1, (ClientSize.Height - priHeaderHeight()) \ Math.Max(1, RowHeight))
        End Function

        Private Function priCanExpand(ByVal node As TreeNodeAdv) As Boolean
            Return Not node.IsLeaf AndAlso (Not node.IsExpandedOnce OrElse node.Nodes.Count > 0)
        End Function
#End Region

#Region " Drawing "
        Friend Sub FireDrawControl(ByVal args As DrawEventArgs)
            RaiseEvent DrawControl(Me, args)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            priRefresh()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim w As Integer = ClientSize.Width - If(mScroll.Visible, mScroll.Width, 0)
            Dim top As Integer = priHeaderHeight()
            For i As Integer = mScroll.Value To mRows.Count - 1
                Dim y As Integer = top + (i - mScroll.Value) * RowHeight
                If y > ClientSize.Height Then Exit For
                Dim node As TreeNodeAdv = mRows(i)
                Dim ctx As New DrawContext()
                ctx.Graphics = g
                ctx.Font = Font
                ctx.Enabled = Enabled
                ctx.DrawFocus = Focused AndAlso node Is mSelected
                If node Is mSelected Then ctx.DrawSelection = If(Focused, DrawSelectionMode.Active, DrawSelectionMode.Inactive)
                Dim rowRect As New Rectangle(0, y, w, RowHeight)
                RaiseEvent RowDraw(Me, New TreeViewRowDrawEventArgs(g, e.ClipRectangle, node, ctx, i, rowRect))
                If UseColumns Then
                    Dim x As Integer = 0
                    For Each col As TreeColumn In Columns
                        priDrawCell(node, ctx, New Rectangle(x, y, col.Width, RowHeight), col, col Is Columns(0))
                        x += col.Width
                    Next
                Else
                    priDrawCell(node, ctx, rowRect, Nothing, True)
                End If
            Next
            ' Headers are only painted here; dragging a header edge does not resize a column and
            ' clicking a header raises no event, unlike the library.
            If UseColumns Then
                Dim x As Integer = 0
                For Each col As TreeColumn In Columns
                    Dim r As New Rectangle(x, 0, col.Width, top)
                    g.FillRectangle(SystemBrushes.Control, r)
                    g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1)
                    TextRenderer.DrawText(g, col.Header, Font, Rectangle.Inflate(r, -3, 0), SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                    x += col.Width
                Next
            End If
            If mBorderStyle <> BorderStyle.None Then ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub

        ''' <summary>
        ''' The first column holds the indent and the plus/minus box; each node control of the
        ''' column takes its measured width, the last one the rest of the column.
        ''' </summary>
        Private Sub priDrawCell(ByVal node As TreeNodeAdv, ByVal ctx As DrawContext, ByVal cell As Rectangle, ByVal col As TreeColumn, ByVal boFirst As Boolean)
            Dim g As Graphics = ctx.Graphics
            Dim x As Integer = cell.X
            g.SetClip(cell)
            If boFirst Then
                x += (node.Level - 1) * Indent
                If priCanExpand(node) Then
                    Dim b As New Rectangle(x + 5, cell.Y + (cell.Height - 9) \ 2, 8, 8)
                    g.FillRectangle(SystemBrushes.Window, b)
                    Using p As New Pen(LineColor)
                        g.DrawRectangle(p, b)
                    End Using
                    g.DrawLine(SystemPens.ControlText, b.X + 2, b.Y + 4, b.Right - 2, b.Y + 4)
                    If Not node.IsExpanded Then g.DrawLine(SystemPens.ControlText, b.X + 4, b.Y + 2, b.X + 4, b.Bottom - 2)
                End If
                x += Indent
            End If
            Dim ctrls As List(Of NodeControl) = NodeControls.Where(Function(c) If(UseColumns, c.ParentColumn Is col, True)).ToList()
            For j As Integer = 0 To ctrls.Count - 1
                x += ctrls(j).LeftMargin
                Dim cw As Integer = ctrls(j).MeasureSize(node, ctx).Width
                If j = ctrls.Count - 1 OrElse x + cw > cell.Right Then cw = Math.Max(0, cell.Right - x)
                ctx.Bounds = New Rectangle(x, cell.Y, cw, cell.Height)
                If cw > 0 Then ctrls(j).Draw(node, ctx)
                x += cw
            Next
            g.ResetClip()
        End Sub
#End Region

#Region " Input "
        Private Function priNodeAt(ByVal pt As Point) As TreeNodeAdv
            If pt.Y < priHeaderHeight() Then Return Nothing
            Dim i As Integer = (pt.Y - priHeaderHeight()) \ RowHeight + mScroll.Value
            If i < 0 OrElse i >= mRows.Count Then Return Nothing
            Return mRows(i)
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim node As TreeNodeAdv = priNodeAt(e.Location)
            If node Is Nothing Then Return
            Dim ex As Integer = (node.Level - 1) * Indent
            If e.Button = MouseButtons.Left AndAlso e.X >= ex AndAlso e.X < ex + Indent AndAlso priCanExpand(node) Then
                node.IsExpanded = Not node.IsExpanded
                Return
            End If
            SelectedNode = node
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim node As TreeNodeAdv = priNodeAt(e.Location)
            If node Is Nothing Then Return
            Dim args As New TreeNodeAdvMouseEventArgs(e, node)
            RaiseEvent NodeMouseDoubleClick(Me, args)
            If Not args.Handled AndAlso priCanExpand(node) Then node.IsExpanded = Not node.IsExpanded
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not mScroll.Visible Then Return
            Dim v As Integer = mScroll.Value - Math.Sign(e.Delta) * 3
            mScroll.Value = Math.Max(0, Math.Min(v, mScroll.Maximum - mScroll.LargeChange + 1))
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If mRows.Count = 0 Then Return
            Dim i As Integer = mRows.IndexOf(mSelected)
            Select Case e.KeyCode
                Case Keys.Down
                    SelectedNode = mRows(Math.Min(mRows.Count - 1, i + 1))
                Case Keys.Up
                    SelectedNode = mRows(Math.Max(0, i - 1))
                Case Keys.Right
                    If mSelected IsNot Nothing Then mSelected.Expand()
                Case Keys.Left
                    If mSelected Is Nothing Then Return
                    If mSelected.IsExpanded Then
                        mSelected.Collapse()
                    ElseIf mSelected.Parent IsNot mRoot Then
                        SelectedNode = mSelected.Parent
                    End If
                ' Only the four arrow keys act in this stub; Home, End, PageUp and PageDown, which
                ' move the selection in the library, do nothing here.
                Case Else
                    Return
            End Select
            If mSelected IsNot Nothing Then EnsureVisible(mSelected)
        End Sub
#End Region

    End Class

End Namespace
