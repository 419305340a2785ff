' Stand-in for Aga.Controls.Tree (TreeViewAdv): TreeNodeAdv, TreeColumn and the walker
' (TreeViewAdvWalker, ProcessNodeEventArgs, ProcessNodeEventHandler) the program uses with it.
Imports System.ComponentModel

Namespace Aga.Controls.Tree

    ''' <summary>
    ''' One node shown by a TreeViewAdv; Tag is the model's object. Children are read from the
    ''' model the first time the node is expanded.
    ''' </summary>
    Public Class TreeNodeAdv
        Private ReadOnly mChildren As New List(Of TreeNodeAdv)
        Private mExpanded As Boolean

        Friend Sub New(ByVal tree As TreeViewAdv, ByVal tag As Object)
            Me.Tree = tree
            Me.Tag = tag
        End Sub

        Public Property Tag() As Object
        Public ReadOnly Property Tree() As TreeViewAdv
        Public Property Parent() As TreeNodeAdv
        Public Property IsLeaf() As Boolean
        ''' <summary>True once the children have been read from the model.</summary>
        Public Property IsExpandedOnce() As Boolean

        Public ReadOnly Property Children() As System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)
            Get
                Return mChildren.AsReadOnly()
            End Get
        End Property

        Friend ReadOnly Property Nodes() As List(Of TreeNodeAdv)
            Get
                Return mChildren
            End Get
        End Property

        Public ReadOnly Property Level() As Integer
            Get
                If Parent Is Nothing Then Return 0
                Return Parent.Level + 1
            End Get
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                If Parent Is Nothing Then Return -1
                Return Parent.mChildren.IndexOf(Me)
            End Get
        End Property

        Public Property IsExpanded() As Boolean
            Get
                Return mExpanded
            End Get
            Set(ByVal value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        Friend Sub SetExpanded(ByVal value As Boolean)
            mExpanded = value
        End Sub

        Public Sub Expand()
            If Not mExpanded Then Tree.SetExpanded(Me, True)
        End Sub

        Public Sub Collapse()
            If mExpanded Then Tree.SetExpanded(Me, False)
        End Sub

        Public Overrides Function ToString() As String
            If Tag Is Nothing Then Return String.Empty
            Return Tag.ToString()
        End Function
    End Class

    ''' <summary>
    ''' A column of a TreeViewAdv with UseColumns; node controls are placed in it by ParentColumn.
    ''' </summary>
    <DesignTimeVisible(False), ToolboxItem(False)>
    Public Class TreeColumn
        Inherits Component

        Private mHeader As String = String.Empty
        Private mWidth As Integer = 50

        Friend Owner As TreeViewAdv

        Public Property Header() As String
            Get
                Return mHeader
            End Get
            Set(ByVal value As String)
                mHeader = value
                If Owner IsNot Nothing Then Owner.Invalidate()
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return mWidth
            End Get
            Set(ByVal value As Integer)
                mWidth = Math.Max(value, MinColumnWidth)
                If Owner IsNot Nothing Then Owner.Invalidate()
            End Set
        End Property

        Public Property MinColumnWidth() As Integer
        Public Property SortOrder() As SortOrder
        Public Property TooltipText() As String
    End Class

    Public Class ProcessNodeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal node As TreeNodeAdv)
            Me.Node = node
        End Sub

        Public ReadOnly Property Node() As TreeNodeAdv
        Public Property ProcessDescendants() As Boolean = True
        Public Property StopProcessing() As Boolean
    End Class

    Public Delegate Sub ProcessNodeEventHandler(ByVal sender As Object, ByVal e As ProcessNodeEventArgs)

    ''' <summary>
    ''' Visits the nodes of a TreeViewAdv depth first, raising ProcessNode for each. The children
    ''' are taken after the event, so a handler that reloads them has its new children walked.
    ''' </summary>
    Public Class TreeViewAdvWalker
        Private ReadOnly mTree As TreeViewAdv

        Public Event ProcessNode As ProcessNodeEventHandler

        Public Sub New(ByVal tree As TreeViewAdv)
            mTree = tree
        End Sub

        Public Sub ProcessTree()
            priWalk(New List(Of TreeNodeAdv)(mTree.Root.Children))
        End Sub

        Public Sub ProcessBranch(ByVal rootNode As TreeNodeAdv)
            priWalk(New List(Of TreeNodeAdv) From {rootNode})
        End Sub

        ''' <summary>False when a handler asked to stop.</summary>
        Private Function priWalk(ByVal nodes As List(Of TreeNodeAdv)) As Boolean
            For Each node As TreeNodeAdv In nodes
                Dim e As New ProcessNodeEventArgs(node)
                RaiseEvent ProcessNode(Me, e)
                If e.StopProcessing Then Return False
                If e.ProcessDescendants AndAlso Not priWalk(New List(Of TreeNodeAdv)(node.Children)) Then Return False
            Next
            Return True
        End Function
    End Class

End Namespace
