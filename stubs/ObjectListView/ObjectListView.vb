' Stand-in for BrightIdeasSoftware.ObjectListView: a ListView whose rows are objects, each column showing
' one aspect of them, with an optional renderer per column and a message when the list is empty.
Imports System.ComponentModel

Namespace BrightIdeasSoftware

    Public Class ObjectListView
        Inherits ListView
        Implements ISupportInitialize

        ''' <summary>
        ''' How the columns can be chosen with a right click on the header.
        ''' </summary>
        Public Enum ColumnSelectBehaviour
            None
            InlineMenu
            Submenu
            ModelDialog
        End Enum

        Private mAllColumns As New List(Of OLVColumn)
        Private mSelectedColumnTint As Color = Color.Empty
        Private mEmptyListMsg As String

        Public Property SelectColumnsOnRightClickBehaviour As ColumnSelectBehaviour = ColumnSelectBehaviour.InlineMenu
        Public Property ShowCommandMenuOnRightClick As Boolean
        Public Property TintSortColumn As Boolean
        Public Property UseCustomSelectionColors As Boolean
        Public Property UseFiltering As Boolean
        Public Property HighlightBackgroundColor As Color = SystemColors.Highlight
        Public Property MenuLabelColumns As String = "Columns"
        Public Property MenuLabelGroupBy As String = "Group by '{0}'"
        Public Property MenuLabelLockGroupingOn As String = "Lock grouping on '{0}'"
        Public Property MenuLabelSelectColumns As String = "Select Columns..."
        Public Property MenuLabelSortAscending As String = "Sort ascending by '{0}'"
        Public Property MenuLabelSortDescending As String = "Sort descending by '{0}'"
        Public Property MenuLabelTurnOffGroups As String = "Turn off groups"
        Public Property MenuLabelUnlockGroupingOn As String = "Unlock grouping from '{0}'"
        Public Property MenuLabelUnsort As String = "Unsort"
        Public ReadOnly Property OverlayText As New TextOverlay

        Public Property SelectedColumnTint As Color
            Get
                Return mSelectedColumnTint
            End Get
            Set(ByVal value As Color)
                mSelectedColumnTint = value
            End Set
        End Property

        ''' <summary>
        ''' Tutte le colonne, anche quelle non mostrate.
        ''' </summary>
        Public ReadOnly Property AllColumns As List(Of OLVColumn)
            Get
                Return mAllColumns
            End Get
        End Property

        ''' <summary>
        ''' Il messaggio disegnato sulla lista quando non ha righe.
        ''' </summary>
        Public Property EmptyListMsg As String
            Get
                Return mEmptyListMsg
            End Get
            Set(ByVal value As String)
                mEmptyListMsg = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' L'indice della riga selezionata, -1 se nessuna.
        ''' </summary>
        <Bindable(True)> _
        Public Property SelectedIndex As Integer
            Get
                If SelectedIndices.Count = 0 Then Return -1
                Return SelectedIndices(0)
            End Get
            Set(ByVal value As Integer)
                If value = SelectedIndex Then Return
                SelectedItems.Clear()
                If value >= 0 AndAlso value < Items.Count Then
                    Items(value).Selected = True
                    Items(value).Focused = True
                    EnsureVisible(value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' L'oggetto della riga selezionata, Nothing se nessuna.
        ''' </summary>
        Public ReadOnly Property SelectedObject As Object
            Get
                If SelectedItems.Count = 0 Then Return Nothing
                Return SelectedItems(0).Tag
            End Get
        End Property

        Public Sub New()
            Me.View = View.Details
            Me.FullRowSelect = True
        End Sub

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        ''' <summary>
        ''' Vero mentre BuildList riempie le righe.
        ''' </summary>
        Protected Building As Boolean

        ''' <summary>
        ''' Mostra le colonne date (tutte le AllColumns visibili) e riempie le righe con gli oggetti.
        ''' </summary>
        Protected Sub BuildList(ByVal objects As IEnumerable)
            ' The rows checked before keep their check (by their DataRow, or by the object itself).
            Dim lisChecked As New HashSet(Of Object)
            For Each lvi As ListViewItem In CheckedItems
                lisChecked.Add(Chiave(lvi.Tag))
            Next
            BeginUpdate()
            Building = True
            Try
                Items.Clear()
                If Columns.Count <> mAllColumns.Count Then
                    Columns.Clear()
                    Columns.AddRange(mAllColumns.ToArray())
                End If
                For Each o As Object In If(objects, New Object() {})
                    Dim lvi As New ListViewItem(AspectText(o, 0)) With {.Tag = o}
                    For i As Integer = 1 To mAllColumns.Count - 1
                        lvi.SubItems.Add(AspectText(o, i))
                    Next
                    lvi.ImageIndex = GetImageIndex(o)
                    Items.Add(lvi)
                    If lisChecked.Contains(Chiave(o)) Then lvi.Checked = True
                Next
            Finally
                Building = False
                EndUpdate()
            End Try
            Invalidate()
        End Sub

        ''' <summary>
        ''' Aggiorna i testi della riga i dal suo oggetto.
        ''' </summary>
        Protected Sub RefreshRow(ByVal i As Integer, ByVal o As Object)
            If i < 0 OrElse i >= Items.Count Then Return
            Dim lvi As ListViewItem = Items(i)
            lvi.Tag = o
            For j As Integer = 0 To Math.Min(lvi.SubItems.Count, mAllColumns.Count) - 1
                lvi.SubItems(j).Text = AspectText(o, j)
            Next
        End Sub

        Private Shared Function Chiave(ByVal o As Object) As Object
            Dim drv As DataRowView = TryCast(o, DataRowView)
            Return If(drv Is Nothing, o, drv.Row)
        End Function

        Private Function AspectText(ByVal o As Object, ByVal iCol As Integer) As String
            If iCol >= mAllColumns.Count Then Return String.Empty
            Dim v As Object = mAllColumns(iCol).GetValue(o)
            If v Is Nothing OrElse IsDBNull(v) Then Return String.Empty
            Return Convert.ToString(v)
        End Function

        ''' <summary>
        ''' L'immagine di una riga in SmallImageList; -1 nessuna.
        ''' </summary>
        Protected Overridable Function GetImageIndex(ByVal o As Object) As Integer
            Return -1
        End Function

        Protected Overrides Sub OnDrawColumnHeader(ByVal e As DrawListViewColumnHeaderEventArgs)
            e.DrawDefault = True
            MyBase.OnDrawColumnHeader(e)
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawListViewItemEventArgs)
            e.DrawDefault = (View <> View.Details)
            MyBase.OnDrawItem(e)
        End Sub

        ''' <summary>
        ''' Una cella con renderer la disegna il renderer; le altre come di norma.
        ''' </summary>
        Protected Overrides Sub OnDrawSubItem(ByVal e As DrawListViewSubItemEventArgs)
            Dim r As BaseRenderer = If(e.ColumnIndex < mAllColumns.Count, mAllColumns(e.ColumnIndex).Renderer, Nothing)
            If r Is Nothing Then
                e.DrawDefault = True
            Else
                r.ListView = Me
                r.ListItem = e.Item
                r.Render(e.Graphics, e.Bounds)
            End If
            MyBase.OnDrawSubItem(e)
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            ' WM_PAINT: the empty-list message goes over an empty list.
            If m.Msg = &HF AndAlso Items.Count = 0 AndAlso Not String.IsNullOrEmpty(If(mEmptyListMsg, OverlayText.Text)) Then
                Using g As Graphics = CreateGraphics()
                    TextRenderer.DrawText(g, If(mEmptyListMsg, OverlayText.Text), Font, ClientRectangle, SystemColors.GrayText, _
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
                End Using
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Il testo sovrapposto alla lista vuota.
    ''' </summary>
    Public Class TextOverlay
        Public Property Text As String
    End Class

    ''' <summary>
    ''' Una colonna: mostra la proprietà o il campo AspectName dell'oggetto della riga.
    ''' </summary>
    Public Class OLVColumn
        Inherits ColumnHeader

        Public Property AspectName As String
        Public Property Renderer As BaseRenderer

        Public Function GetValue(ByVal o As Object) As Object
            If o Is Nothing OrElse String.IsNullOrEmpty(AspectName) Then Return Nothing
            Dim drv As DataRowView = TryCast(o, DataRowView)
            If drv IsNot Nothing Then
                Return If(drv.Row.Table.Columns.Contains(AspectName), drv(AspectName), Nothing)
            End If
            Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(o).Find(AspectName, True)
            Return If(pd Is Nothing, Nothing, pd.GetValue(o))
        End Function
    End Class

    ''' <summary>
    ''' Disegna una cella; le sottoclassi ridefiniscono Render.
    ''' </summary>
    Public Class BaseRenderer
        Public Property ListView As ObjectListView
        Public Property ListItem As ListViewItem

        Public ReadOnly Property IsItemSelected As Boolean
            Get
                Return ListItem IsNot Nothing AndAlso ListItem.Selected
            End Get
        End Property

        Public Overridable Sub Render(ByVal g As Graphics, ByVal r As Rectangle)
            DrawBackground(g, r)
        End Sub

        Protected Sub DrawBackground(ByVal g As Graphics, ByVal r As Rectangle)
            Dim c As Color = If(IsItemSelected, If(ListView IsNot Nothing, ListView.HighlightBackgroundColor, SystemColors.Highlight), _
                                If(ListView IsNot Nothing, ListView.BackColor, SystemColors.Window))
            Using b As New SolidBrush(c)
                g.FillRectangle(b, r)
            End Using
        End Sub
    End Class

    Public Delegate Function RenderDelegate(ByVal e As EventArgs, ByVal g As Graphics, ByVal r As Rectangle, ByVal rowObject As Object) As Boolean

    ''' <summary>
    ''' Vista tipizzata di un ObjectListView.
    ''' </summary>
    Public Class TypedObjectListView(Of T As Class)
        Private ReadOnly mListView As ObjectListView

        Public Sub New(ByVal olv As ObjectListView)
            mListView = olv
        End Sub
    End Class

End Namespace
