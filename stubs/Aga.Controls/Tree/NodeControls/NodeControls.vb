' Stand-in for Aga.Controls.Tree.NodeControls (TreeViewAdv): the node controls that draw a node's
' icon and texts in the tree's columns, and DrawEventArgs.
Imports System.ComponentModel

Namespace Aga.Controls.Tree.NodeControls

    <DesignTimeVisible(False), ToolboxItem(False)>
    Public MustInherit Class NodeControl
        Inherits Component

        Private mParentColumn As TreeColumn

        Public Property Parent() As TreeViewAdv
        Public Property LeftMargin() As Integer

        Public Property ParentColumn() As TreeColumn
            Get
                Return mParentColumn
            End Get
            Set(ByVal value As TreeColumn)
                mParentColumn = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property

        Public MustOverride Function MeasureSize(ByVal node As TreeNodeAdv, ByVal context As DrawContext) As Size
        Public MustOverride Sub Draw(ByVal node As TreeNodeAdv, ByVal context As DrawContext)
    End Class

    ''' <summary>
    ''' Reads its value from the property DataPropertyName of the node's Tag.
    ''' </summary>
    Public MustInherit Class BindableControl
        Inherits NodeControl

        Public Property DataPropertyName() As String = String.Empty

        Public Overridable Function GetValue(ByVal node As TreeNodeAdv) As Object
            If node Is Nothing OrElse node.Tag Is Nothing OrElse String.IsNullOrEmpty(DataPropertyName) Then Return Nothing
            Dim pi As Reflection.PropertyInfo = node.Tag.GetType().GetProperty(DataPropertyName)
            If pi Is Nothing Then Return Nothing
            Return pi.GetValue(node.Tag, Nothing)
        End Function
    End Class

    Public Class NodeIcon
        Inherits BindableControl

        Public Property ScaleMode() As ImageScaleMode = ImageScaleMode.Clip

        Protected Overridable Function GetIcon(ByVal node As TreeNodeAdv) As Image
            Return TryCast(GetValue(node), Image)
        End Function

        Public Overrides Function MeasureSize(ByVal node As TreeNodeAdv, ByVal context As DrawContext) As Size
            Dim img As Image = GetIcon(node)
            If img Is Nothing Then Return Size.Empty
            Return img.Size
        End Function

        Public Overrides Sub Draw(ByVal node As TreeNodeAdv, ByVal context As DrawContext)
            Dim img As Image = GetIcon(node)
            If img Is Nothing Then Return
            Dim r As Rectangle = context.Bounds
            Dim y As Integer = r.Y + Math.Max(0, (r.Height - img.Height) \ 2)
            If ScaleMode = ImageScaleMode.Clip Then
                context.Graphics.DrawImageUnscaledAndClipped(img, New Rectangle(r.X, y, Math.Min(img.Width, r.Width), Math.Min(img.Height, r.Height)))
            Else
                context.Graphics.DrawImage(img, New Rectangle(r.X, r.Y, Math.Min(img.Width, r.Width), Math.Min(img.Height, r.Height)))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Adds nothing to NodeIcon in this stub, so a node whose bound value is not an image shows no
    ''' icon, unlike the library's NodeStateIcon, which then falls back to built-in leaf, opened and
    ''' closed folder images.
    ''' </summary>
    Public Class NodeStateIcon
        Inherits NodeIcon
    End Class

    ''' <summary>
    ''' Shows an animation while a node loads its children in the background. Children are read
    ''' synchronously here, so it takes no room.
    ''' </summary>
    Public Class ExpandingIcon
        Inherits NodeControl

        Public Overrides Function MeasureSize(ByVal node As TreeNodeAdv, ByVal context As DrawContext) As Size
            Return Size.Empty
        End Function

        ''' <summary>
        ''' The body is empty, so nothing is drawn even while a node expands, unlike the library's
        ''' ExpandingIcon, which draws its animation.
        ''' </summary>
        Public Overrides Sub Draw(ByVal node As TreeNodeAdv, ByVal context As DrawContext)
        End Sub
    End Class

    Public Class DrawEventArgs
        Inherits EventArgs

        Public Sub New(ByVal node As TreeNodeAdv, ByVal control As NodeControl, ByVal context As DrawContext, ByVal text As String)
            Me.Node = node
            Me.Control = control
            Me.Context = context
            Me.Text = text
        End Sub

        Public ReadOnly Property Node() As TreeNodeAdv
        Public ReadOnly Property Control() As NodeControl
        Public ReadOnly Property Context() As DrawContext
        Public Property Text() As String
        Public Property TextColor() As Color
        Public Property BackgroundBrush() As Brush
        Public Property Font() As Font
    End Class

    Public MustInherit Class BaseTextControl
        Inherits BindableControl

        Public Property Font() As Font
        Public Property Trimming() As StringTrimming = StringTrimming.None
        Public Property TrimMultiLine() As Boolean
        Public Property VerticalAlign() As VerticalAlignment = VerticalAlignment.Center
        Public Property IncrementalSearchEnabled() As Boolean

        Public Event DrawText As EventHandler(Of DrawEventArgs)

        Protected Overridable Function GetLabel(ByVal node As TreeNodeAdv) As String
            Dim v As Object = GetValue(node)
            If v Is Nothing Then Return String.Empty
            Dim s As String = v.ToString()
            If TrimMultiLine Then
                Dim i As Integer = s.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
                If i >= 0 Then s = s.Substring(0, i) & "..."
            End If
            Return s
        End Function

        Private Function priFont(ByVal context As DrawContext) As Font
            If Font IsNot Nothing Then Return Font
            Return context.Font
        End Function

        Public Overrides Function MeasureSize(ByVal node As TreeNodeAdv, ByVal context As DrawContext) As Size
            Dim s As String = GetLabel(node)
            If s.Length = 0 Then Return New Size(0, 0)
            Return TextRenderer.MeasureText(context.Graphics, s, priFont(context), New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPrefix)
        End Function

        ''' <summary>
        ''' The tree's DrawControl and then the control's DrawText may change the colours.
        ''' </summary>
        Public Overrides Sub Draw(ByVal node As TreeNodeAdv, ByVal context As DrawContext)
            Dim args As New DrawEventArgs(node, Me, context, GetLabel(node))
            args.Font = priFont(context)
            args.TextColor = If(Parent IsNot Nothing, Parent.ForeColor, SystemColors.ControlText)
            Select Case context.DrawSelection
                Case DrawSelectionMode.Active
                    args.TextColor = SystemColors.HighlightText
                    args.BackgroundBrush = SystemBrushes.Highlight
                Case DrawSelectionMode.Inactive
                    args.BackgroundBrush = SystemBrushes.InactiveBorder
            End Select
            If Parent IsNot Nothing Then Parent.FireDrawControl(args)
            RaiseEvent DrawText(Me, args)

            Dim r As Rectangle = context.Bounds
            If args.BackgroundBrush IsNot Nothing AndAlso args.Text.Length > 0 Then
                Dim w As Integer = Math.Min(r.Width, MeasureSize(node, context).Width)
                context.Graphics.FillRectangle(args.BackgroundBrush, New Rectangle(r.X, r.Y, w, r.Height))
            End If
            Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine
            If Trimming <> StringTrimming.None Then flags = flags Or TextFormatFlags.EndEllipsis
            Select Case VerticalAlign
                Case VerticalAlignment.Top
                    flags = flags Or TextFormatFlags.Top
                Case VerticalAlignment.Bottom
                    flags = flags Or TextFormatFlags.Bottom
                Case Else
                    flags = flags Or TextFormatFlags.VerticalCenter
            End Select
            TextRenderer.DrawText(context.Graphics, args.Text, args.Font, r, args.TextColor, flags)
        End Sub
    End Class

    Public Class NodeTextBox
        Inherits BaseTextControl
    End Class

End Namespace
