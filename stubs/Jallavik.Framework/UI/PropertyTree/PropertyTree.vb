' Stand-in for the framework's PropertyTree: an options-dialog control, a tree of panes on the left (PaneNodes)
' and the selected pane (a PropertyPane, a captioned panel) filling the right.
Imports System.ComponentModel

Namespace Jallavik.Framework.UI.PropertyTree

    Public Class PropertyPane
        Inherits ucHeaderPanel
        Implements ISupportInitialize

        Public Property ImageIndex As Integer = -1
        Public Property SelectedImageIndex As Integer = -1

        ''' <summary>
        ''' Il controllo del pannello che ha il fuoco; impostarlo gli dà il fuoco.
        ''' </summary>
        Public Property ActiveControl As Control
            Get
                Return Controls.Cast(Of Control)().FirstOrDefault(Function(c) c.ContainsFocus)
            End Get
            Set(ByVal value As Control)
                If value IsNot Nothing Then value.Focus()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

    ''' <summary>
    ''' Un nodo dell'albero: il suo pannello, col titolo del pannello come testo.
    ''' </summary>
    Public Class PaneNode
        Public Property Pane As PropertyPane
        Friend TreeNode As TreeNode

        Public ReadOnly Property Text As String
            Get
                Return If(String.IsNullOrEmpty(Pane.CaptionText), Pane.Text, Pane.CaptionText)
            End Get
        End Property
    End Class

    Public Class PaneNodeCollection
        Inherits List(Of PaneNode)

        Private ReadOnly mTree As PropertyTree

        Friend Sub New(ByVal pt As PropertyTree)
            mTree = pt
        End Sub

        ''' <summary>
        ''' Aggiunge il pannello all'albero, in posizione iIndice, con le sue immagini.
        ''' </summary>
        Public Overloads Function Add(ByVal pane As PropertyPane, ByVal iIndice As Integer, ByVal iImmagine As Integer, ByVal iImmagineSel As Integer) As PaneNode
            Dim pn As New PaneNode With {.Pane = pane}
            pn.TreeNode = New TreeNode(pn.Text) With {.Tag = pn, .ImageIndex = iImmagine, .SelectedImageIndex = iImmagineSel}
            iIndice = Math.Max(0, Math.Min(iIndice, Count))
            Insert(iIndice, pn)
            mTree.Albero.Nodes.Insert(iIndice, pn.TreeNode)
            pane.Dock = DockStyle.Fill
            pane.Visible = False
            mTree.Destra.Controls.Add(pane)
            Return pn
        End Function
    End Class

    Public Class PropertyTree
        Inherits UserControl
        Implements ISupportInitialize

        Friend ReadOnly Albero As New TreeView With {.Dock = DockStyle.Left, .Width = 150, .HideSelection = False}
        Private ReadOnly mDivisore As New Splitter With {.Dock = DockStyle.Left}
        Friend ReadOnly Destra As New Panel With {.Dock = DockStyle.Fill}
        Private ReadOnly mIntestazione As New ucHeaderPanel With {.Dock = DockStyle.Top, .Height = 26, .Visible = False, .BorderStyle = BorderStyles.None}
        Private ReadOnly mPaneNodes As PaneNodeCollection
        Private mSelected As PaneNode

        Public Sub New()
            mPaneNodes = New PaneNodeCollection(Me)
            Destra.Controls.Add(mIntestazione)
            Controls.AddRange(New Control() {Destra, mDivisore, Albero})
            AddHandler Albero.AfterSelect, Sub(s, e) SelectedPaneNode = TryCast(e.Node.Tag, PaneNode)
        End Sub

        Public ReadOnly Property PaneNodes As PaneNodeCollection
            Get
                Return mPaneNodes
            End Get
        End Property

        ''' <summary>
        ''' Il nodo mostrato: il suo pannello riempie la destra.
        ''' </summary>
        Public Property SelectedPaneNode As PaneNode
            Get
                Return mSelected
            End Get
            Set(ByVal value As PaneNode)
                mSelected = value
                For Each pn As PaneNode In mPaneNodes
                    pn.Pane.Visible = (pn Is value)
                Next
                If value IsNot Nothing Then
                    Albero.SelectedNode = value.TreeNode
                    mIntestazione.CaptionText = value.Text
                    value.Pane.BringToFront()
                End If
                mIntestazione.Invalidate()
            End Set
        End Property

        Public Property ImageList As ImageList
            Get
                Return Albero.ImageList
            End Get
            Set(ByVal value As ImageList)
                Albero.ImageList = value
            End Set
        End Property

        Public Property Indent As Integer
            Get
                Return Albero.Indent
            End Get
            Set(ByVal value As Integer)
                Albero.Indent = value
            End Set
        End Property

        Public Property SelectedImageIndex As Integer
            Get
                Return Albero.SelectedImageIndex
            End Get
            Set(ByVal value As Integer)
                Albero.SelectedImageIndex = Math.Max(0, value)
            End Set
        End Property

        Public Property ShowLines As Boolean
            Get
                Return Albero.ShowLines
            End Get
            Set(ByVal value As Boolean)
                Albero.ShowLines = value
            End Set
        End Property

        Public Property ShowPlusMinus As Boolean
            Get
                Return Albero.ShowPlusMinus
            End Get
            Set(ByVal value As Boolean)
                Albero.ShowPlusMinus = value
            End Set
        End Property

        Public Property ShowRootLines As Boolean
            Get
                Return Albero.ShowRootLines
            End Get
            Set(ByVal value As Boolean)
                Albero.ShowRootLines = value
            End Set
        End Property

        Public Property ShowTreeView As Boolean
            Get
                Return Albero.Visible
            End Get
            Set(ByVal value As Boolean)
                Albero.Visible = value
                mDivisore.Visible = value
            End Set
        End Property

        Public Property SplitterColor As Color
            Get
                Return mDivisore.BackColor
            End Get
            Set(ByVal value As Color)
                mDivisore.BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' La larghezza dell'albero (la posizione dello splitter); 0 lascia quella predefinita.
        ''' </summary>
        Public Property SplitterLeft As Integer
            Get
                Return Albero.Width
            End Get
            Set(ByVal value As Integer)
                If value > 0 Then Albero.Width = value
            End Set
        End Property

        Public Property PaneHeaderVisible As Boolean
            Get
                Return mIntestazione.Visible
            End Get
            Set(ByVal value As Boolean)
                mIntestazione.Visible = value
            End Set
        End Property

        Public Property PaneHeaderBeginColor As Color
            Get
                Return mIntestazione.CaptionBeginColor
            End Get
            Set(ByVal value As Color)
                If Not value.IsEmpty Then mIntestazione.CaptionBeginColor = value
            End Set
        End Property

        Public Property PaneHeaderEndColor As Color
            Get
                Return mIntestazione.CaptionEndColor
            End Get
            Set(ByVal value As Color)
                If Not value.IsEmpty Then mIntestazione.CaptionEndColor = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
            If mSelected Is Nothing AndAlso mPaneNodes.Count > 0 Then SelectedPaneNode = mPaneNodes(0)
        End Sub

    End Class

End Namespace
