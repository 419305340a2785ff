' Stand-in for Aga.Controls.Tree (TreeViewAdv): the model side, TreePath, ITreeModel and its
' event arguments, the enumerations and event arguments the tree raises.
Namespace Aga.Controls.Tree

    ''' <summary>
    ''' Path of model objects from the first level down to a node; Empty is the root.
    ''' </summary>
    Public Class TreePath
        Private ReadOnly mPath As Object()

        Public Shared ReadOnly Empty As New TreePath()

        Public Sub New()
            mPath = New Object() {}
        End Sub

        Public Sub New(ByVal node As Object)
            mPath = New Object() {node}
        End Sub

        Public Sub New(ByVal path As Object())
            mPath = path
        End Sub

        Public Sub New(ByVal parent As TreePath, ByVal node As Object)
            mPath = New Object(parent.mPath.Length) {}
            parent.mPath.CopyTo(mPath, 0)
            mPath(mPath.Length - 1) = node
        End Sub

        Public ReadOnly Property FullPath() As Object()
            Get
                Return mPath
            End Get
        End Property

        Public ReadOnly Property LastNode() As Object
            Get
                If mPath.Length = 0 Then Return Nothing
                Return mPath(mPath.Length - 1)
            End Get
        End Property

        Public Function IsEmpty() As Boolean
            Return mPath.Length = 0
        End Function
    End Class

    Public Class TreePathEventArgs
        Inherits EventArgs

        Public Sub New(ByVal path As TreePath)
            ' A null path becomes TreePath.Empty in this stub, whereas the library's constructor
            ' throws ArgumentNullException for a null path.
            Me.Path = If(path, TreePath.Empty)
        End Sub

        Public ReadOnly Property Path() As TreePath
    End Class

    ''' <summary>
    ''' Children (and their indices in the parent's list) inserted, removed or changed under Path.
    ''' </summary>
    Public Class TreeModelEventArgs
        Inherits TreePathEventArgs

        Public Sub New(ByVal parent As TreePath, ByVal indices As Integer(), ByVal children As Object())
            MyBase.New(parent)
            ' Indices and children are stored without checks here; the library throws when
            ' children is null or when indices is not null and its length differs from that of
            ' children.
            Me.Indices = indices
            Me.Children = children
        End Sub

        Public ReadOnly Property Indices() As Integer()
        Public ReadOnly Property Children() As Object()
    End Class

    Public Interface ITreeModel
        Function GetChildren(ByVal treePath As TreePath) As IEnumerable
        Function IsLeaf(ByVal treePath As TreePath) As Boolean
        Event NodesChanged As EventHandler(Of TreeModelEventArgs)
        Event NodesInserted As EventHandler(Of TreeModelEventArgs)
        Event NodesRemoved As EventHandler(Of TreeModelEventArgs)
        Event StructureChanged As EventHandler(Of TreePathEventArgs)
    End Interface

    Public Enum ImageScaleMode
        Clip
        Fit
        ScaleDown
        ScaleUp
        AlwaysScale
    End Enum

    Public Enum VerticalAlignment
        Top
        Bottom
        Center
    End Enum

    Public Enum DrawSelectionMode
        None
        Active
        Inactive
        FullRowSelect
    End Enum

    Public Structure DrawContext
        Public Property Graphics() As Graphics
        Public Property Bounds() As Rectangle
        Public Property Font() As Font
        Public Property DrawSelection() As DrawSelectionMode
        Public Property DrawFocus() As Boolean
        Public Property Enabled() As Boolean
    End Structure

    Public Class TreeViewAdvEventArgs
        Inherits EventArgs

        Public Sub New(ByVal node As TreeNodeAdv)
            Me.Node = node
        End Sub

        Public ReadOnly Property Node() As TreeNodeAdv
    End Class

    Public Class TreeNodeAdvMouseEventArgs
        Inherits MouseEventArgs

        Public Sub New(ByVal args As MouseEventArgs, ByVal node As TreeNodeAdv)
            MyBase.New(args.Button, args.Clicks, args.X, args.Y, args.Delta)
            Me.Node = node
        End Sub

        Public ReadOnly Property Node() As TreeNodeAdv
        Public Property Handled() As Boolean
    End Class

    Public Class TreeViewRowDrawEventArgs
        Inherits PaintEventArgs

        Public Sub New(ByVal graphics As Graphics, ByVal clipRectangle As Rectangle, ByVal node As TreeNodeAdv, ByVal context As DrawContext, ByVal row As Integer, ByVal rowRect As Rectangle)
            MyBase.New(graphics, clipRectangle)
            Me.Node = node
            Me.Context = context
            Me.Row = row
            Me.RowRect = rowRect
        End Sub

        Public ReadOnly Property Node() As TreeNodeAdv
        Public ReadOnly Property Context() As DrawContext
        Public ReadOnly Property Row() As Integer
        Public ReadOnly Property RowRect() As Rectangle
    End Class

End Namespace
