Imports Aga.Controls.Tree
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users

Namespace Core.UI.Tree

    ''' <summary>
    ''' Filled by DataLoading handlers: set DataReader with the child rows of Node, or Cancel. The
    ''' model disposes the reader after reading it.
    ''' </summary>
    Public Class BaseTreeModelDataLoadingEventArgs
        Inherits EventArgs

        Public Sub New(ByVal node As BaseNode)
            Me.Node = node
        End Sub

        ''' <summary>Nodo di cui caricare i figli; Nothing per il primo livello.</summary>
        Public ReadOnly Property Node() As BaseNode
        ''' <summary>
        ''' Its column names decide in priNode which kind of node each row becomes, and a GUID
        ''' column is read for every row.
        ''' </summary>
        Public Property DataReader() As IDataReader
        Public Property Cancel() As Boolean
    End Class

    ''' <summary>
    ''' Modello dell'albero archivio. Per ogni livello chiede il reader a DataLoading, crea i nodi
    ''' dalle righe (aziende, progetti, macchine, nodi FT) e, a ogni nuova lettura, riporta
    ''' all'albero i nodi aggiunti, tolti o cambiati.
    ''' </summary>
    Public Class BaseTreeModel
        Implements ITreeModel

        ''' <summary>
        ''' First-level nodes from the last read. It is Nothing until the first read, so the first
        ''' read raises no change events.
        ''' </summary>
        Private mFirst As List(Of BaseNode)

        Public Event DataLoading As EventHandler(Of BaseTreeModelDataLoadingEventArgs)
        Public Event NodesChanged As EventHandler(Of TreeModelEventArgs) Implements ITreeModel.NodesChanged
        Public Event NodesInserted As EventHandler(Of TreeModelEventArgs) Implements ITreeModel.NodesInserted
        Public Event NodesRemoved As EventHandler(Of TreeModelEventArgs) Implements ITreeModel.NodesRemoved
        Public Event StructureChanged As EventHandler(Of TreePathEventArgs) Implements ITreeModel.StructureChanged

        ''' <summary>
        ''' Walks Parent upward and inserts each node at the front, so the path starts at the
        ''' first-level ancestor and ends at node.
        ''' </summary>
        Public Function GetPath(ByVal node As BaseNode) As TreePath
            Dim lst As New List(Of Object)
            While Not node Is Nothing
                lst.Insert(0, node)
                node = node.Parent
            End While
            Return New TreePath(lst.ToArray)
        End Function

        ''' <summary>
        ''' An empty path or an object that is not a BaseNode counts as not a leaf.
        ''' </summary>
        Public Function IsLeaf(ByVal treePath As TreePath) As Boolean Implements ITreeModel.IsLeaf
            Dim n As BaseNode = TryCast(treePath.LastNode, BaseNode)
            Return Not n Is Nothing AndAlso n.IsLeaf
        End Function

        ''' <summary>
        ''' Rilegge i figli del nodo in fondo al percorso e li confronta con quelli gia' letti.
        ''' </summary>
        Public Overridable Function GetChildren(ByVal treePath As TreePath) As IEnumerable Implements ITreeModel.GetChildren
            ' An empty path gives a Nothing parent, meaning the first level, and compares against
            ' mFirst.
            Dim parent As BaseNode = TryCast(treePath.LastNode, BaseNode)
            Dim old As List(Of BaseNode) = If(parent Is Nothing, mFirst, parent.Nodes)
            Dim lst As New List(Of BaseNode)

            ' una linea elenca per primi i suoi componenti
            If Not parent Is Nothing AndAlso parent.GroupName = "Macchina" AndAlso parent.Linea Then
                Dim nLst As NodeComponenti = Nothing
                ' The components node from the previous read is reused, so it stays the same
                ' object and priNotify counts it as kept, not as removed and added.
                If Not old Is Nothing Then nLst = CType(old.Find(Function(n) TypeOf n Is NodeComponenti), NodeComponenti)
                If nLst Is Nothing Then nLst = New NodeComponenti With {.GUID = parent.GUID, .GroupName = "ListaComponenti", .Parent = parent, .Model = Me, .IconState = "Ma2ZZZ"}
                nLst.Text = BaseApp.GetString("Componenti")
                nLst.UserAllowedOperation = parent.UserAllowedOperation
                ' The project is the nearest ancestor with group "Progetto" above the line;
                ' without one it stays Nothing.
                nLst.Progetto = parent.Parent
                While Not nLst.Progetto Is Nothing AndAlso nLst.Progetto.GroupName <> "Progetto"
                    nLst.Progetto = nLst.Progetto.Parent
                End While
                lst.Add(nLst)
            End If

            ' Without a handler, with Cancel set, or with no reader, the level holds only the
            ' components node, if any, so the children read before are reported as removed.
            Dim e As New BaseTreeModelDataLoadingEventArgs(parent)
            RaiseEvent DataLoading(Me, e)
            If Not e.Cancel AndAlso Not e.DataReader Is Nothing Then
                Using rd As IDataReader = e.DataReader
                    While rd.Read()
                        ' Case-insensitive keys make the column lookups in priNode ignore casing.
                        ' DBNull becomes Nothing, which priStr turns into an empty string.
                        Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To rd.FieldCount - 1
                            row(rd.GetName(i)) = If(rd.IsDBNull(i), Nothing, rd.GetValue(i))
                        Next
                        lst.Add(priNode(parent, row, old))
                    End While
                End Using
            End If

            ' The new list is stored before the events are raised, so handlers reading the model
            ' already see it.
            If parent Is Nothing Then mFirst = lst Else parent.Nodes = lst
            ' On the first read there is no old list to compare, and the caller uses the returned
            ' list directly.
            If Not old Is Nothing Then priNotify(treePath, old, lst)
            Return lst
        End Function

        ''' <summary>
        ''' Nodi tolti, poi aggiunti (con gli indici nel nuovo elenco); se l'ordine dei rimasti
        ''' cambia, l'intero livello.
        ''' </summary>
        Private Sub priNotify(ByVal path As TreePath, ByVal old As List(Of BaseNode), ByVal lst As List(Of BaseNode))
            ' Removal indices are positions in the old list, since the removed nodes no longer
            ' exist in the new one.
            Dim gone As List(Of BaseNode) = old.FindAll(Function(n) Not lst.Contains(n))
            If gone.Count > 0 Then
                RaiseEvent NodesRemoved(Me, New TreeModelEventArgs(path, gone.Select(Function(n) old.IndexOf(n)).ToArray, gone.ToArray))
            End If
            Dim kept As List(Of BaseNode) = lst.FindAll(Function(n) old.Contains(n))
            ' Compares the order of surviving nodes in both lists. Old [A,B,C] and new [B,A] give
            ' [B,A] against [A,B], so only StructureChanged follows the removal of C.
            If Not kept.SequenceEqual(old.FindAll(Function(n) lst.Contains(n))) Then
                RaiseEvent StructureChanged(Me, New TreePathEventArgs(path))
                Return
            End If
            Dim added As List(Of BaseNode) = lst.FindAll(Function(n) Not old.Contains(n))
            If added.Count > 0 Then
                ' Insert indices refer to the new list. Old [A,B] and new [A,X,B] insert X at 1
                ' and then report A and B as changed at 0 and 2.
                RaiseEvent NodesInserted(Me, New TreeModelEventArgs(path, added.Select(Function(n) lst.IndexOf(n)).ToArray, added.ToArray))
            End If
            If kept.Count > 0 Then
                ' Every surviving node is reported as changed, since priNode may have rewritten
                ' its text, data or permission.
                RaiseEvent NodesChanged(Me, New TreeModelEventArgs(path, kept.Select(Function(n) lst.IndexOf(n)).ToArray, kept.ToArray))
            End If
        End Sub

        ''' <summary>
        ''' Il tipo di nodo si riconosce dalle colonne della riga; un nodo gia' letto con lo stesso
        ''' GUID e gruppo viene aggiornato e riusato.
        ''' </summary>
        Private Function priNode(ByVal parent As BaseNode, ByVal row As Dictionary(Of String, Object), ByVal old As List(Of BaseNode)) As BaseNode
            ' A missing GUID column throws. The value may be a Guid or its string form.
            Dim g As Guid = priGuid(row("GUID"))
            Dim sGroup As String
            Dim node As BaseNode

            ' Columns are checked in this order: NodoSX means a Fascicolo Tecnico node whose group
            ' is its Tipo, RagioneSociale means Azienda, GUIDP_Azienda means Progetto, and
            ' anything else is a Macchina.
            If row.ContainsKey("NodoSX") Then
                sGroup = priStr(row, "Tipo")
            ElseIf row.ContainsKey("RagioneSociale") Then
                sGroup = "Azienda"
            ElseIf row.ContainsKey("GUIDP_Azienda") Then
                sGroup = "Progetto"
            Else
                sGroup = "Macchina"
            End If

            node = Nothing
            ' A node is reused only with the same GUID and group. The components node, which
            ' carries the line's GUID, is never reused here.
            If Not old Is Nothing Then node = old.Find(Function(n) n.GUID = g AndAlso n.GroupName = sGroup AndAlso Not TypeOf n Is NodeComponenti)
            If node Is Nothing Then
                ' Only rows with NodoSX produce NodeOrderedFT, which the Case Else cast below
                ' expects.
                node = If(row.ContainsKey("NodoSX"), New NodeOrderedFT, New BaseNode)
                node.GUID = g
                node.GroupName = sGroup
                node.Parent = parent
                node.Model = Me
            End If
            ' The permission is taken again from the parent on every read; Azienda and Progetto
            ' may then override it.
            If Not parent Is Nothing Then node.UserAllowedOperation = parent.UserAllowedOperation

            Select Case sGroup
                Case "Azienda"
                    ' -1 = tutti i progetti permessi, altrimenti quanti l'utente ne puo' modificare
                    Dim iPermessi As Integer = CInt(row("TotaleProgettiPermessi"))
                    Dim iTotale As Integer = CInt(row("TotaleProgetti"))
                    node.Text = priStr(row, "RagioneSociale")
                    node.UserAllowedOperation = If(iPermessi = -1, BaseNode.UserAllowedOperationEnum.WriteClose, BaseNode.UserAllowedOperationEnum.ReadOnly)
                    node.MoreData = If(iPermessi = -1, iTotale, iPermessi).ToString
                    ' A company with zero projects cannot be expanded.
                    node.IsLeaf = iTotale = 0
                    node.IconState = "AzZZZ"
                Case "Progetto"
                    ' chi non puo' modificare tutta l'azienda modifica i progetti autorizzati
                    If node.UserAllowedOperation <> BaseNode.UserAllowedOperationEnum.WriteClose AndAlso Not clUtente.CurrentUser Is Nothing AndAlso clUtente.CurrentUser.IsLogged Then
                        Dim auth As clAutorizzazioneUtente = clUtente.CurrentUser.GetAuthorization(enumAuthorizations.EditProgetto)
                        ' Authorization can only raise a project to WriteClose, never lower a
                        ' permission already granted.
                        If Not auth Is Nothing AndAlso Not auth.GetGUIDDictionary Is Nothing AndAlso auth.GetGUIDDictionary.ContainsKey(g) Then node.UserAllowedOperation = BaseNode.UserAllowedOperationEnum.WriteClose
                    End If
                    node.Text = priStr(row, "CI")
                    node.MoreData = priStr(row, "Stato")
                    node.IconState = "PrZZZ"
                Case "Macchina"
                    node.Text = priStr(row, "CI")
                    node.MoreData = priStr(row, "Matricola")
                    ' A null flLinea means not a line. Lines get the components node first in
                    ' GetChildren.
                    node.Linea = Not row("flLinea") Is Nothing AndAlso CBool(row("flLinea"))
                    node.IconState = "Ma0ZZZ"
                Case Else
                    Dim ft As NodeOrderedFT = CType(node, NodeOrderedFT)
                    ft.Depth = CInt(row("depth"))
                    ft.NodoSX = CInt(row("NodoSX"))
                    ft.NodoDX = CInt(row("NodoDX"))
                    ' In the nested set, a node whose right bound is its left bound plus one has
                    ' nothing inside it. For example, (4,5) is a leaf, while (2,7) contains
                    ' children.
                    ft.IsLeaf = ft.NodoDX - ft.NodoSX <= 1
                    ' Deeper nodes copy the root machine and the Fascicolo Tecnico model from
                    ' their parent. Nodes on the first level below the machine create that model
                    ' once and keep it in the machine's FTModel.
                    If TypeOf parent Is NodeOrderedFT Then
                        ft.GUIDRoot = parent.GUIDRoot
                        ft.Model = parent.Model
                    Else
                        ' primo livello: il modello FT della macchina, che ne e' la radice
                        If parent.FTModel Is Nothing Then parent.FTModel = New BaseOrderedTreeModel(Me, parent)
                        ft.GUIDRoot = parent.GUID
                        ft.Model = parent.FTModel
                    End If
                    ft.Text = priStr(row, "Titolo")
                    If ft.Text = String.Empty Then ft.Text = priStr(row, "CI")
                    ft.MoreData = priStr(row, "Revisione")
                    ' The icon key is "FT", then the node's Tipo, then "ZZZ".
                    ft.IconState = "FT" & sGroup & "ZZZ"
            End Select
            Return node
        End Function

        ''' <summary>
        ''' A missing column or a null value gives an empty string.
        ''' </summary>
        Private Shared Function priStr(ByVal row As Dictionary(Of String, Object), ByVal sCol As String) As String
            If Not row.ContainsKey(sCol) OrElse row(sCol) Is Nothing Then Return String.Empty
            Return row(sCol).ToString
        End Function

        Private Shared Function priGuid(ByVal v As Object) As Guid
            If TypeOf v Is Guid Then Return CType(v, Guid)
            ' Any other value is parsed from its string form; a malformed string throws.
            Return New Guid(v.ToString)
        End Function
    End Class

    ''' <summary>
    ''' Albero del Fascicolo Tecnico di una macchina (Root). Dentro l'archivio legge i suoi nodi
    ''' tramite il modello che lo contiene; da solo li chiede al proprio DataLoading.
    ''' </summary>
    Public Class BaseOrderedTreeModel
        Inherits BaseTreeModel

        ''' <summary>
        ''' The archive model this tree belongs to. It is Nothing when built with the public
        ''' constructor, and then the model works on its own.
        ''' </summary>
        Private ReadOnly mOwner As BaseTreeModel

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Used by priNode, which passes the machine node as the root.
        ''' </summary>
        Friend Sub New(ByVal owner As BaseTreeModel, ByVal root As BaseNode)
            mOwner = owner
            Me.Root = root
        End Sub

        Public Property Root() As BaseNode

        ''' <summary>
        ''' Con boDaRoot il percorso parte sotto Root, altrimenti dal primo livello dell'albero.
        ''' </summary>
        Public Overloads Function GetPath(ByVal node As BaseNode, ByVal boDaRoot As Boolean) As TreePath
            ' For example, the path [Azienda, Progetto, Macchina, N1, N2] with Root = Macchina
            ' becomes [N1, N2]. If Root is not in the path, IndexOf gives -1 and the whole path is
            ' kept.
            Dim path As TreePath = GetPath(node)
            If Not boDaRoot OrElse Root Is Nothing Then Return path
            Dim i As Integer = Array.IndexOf(path.FullPath, Root)
            Return New TreePath(path.FullPath.Skip(i + 1).ToArray)
        End Function

        Public Overrides Function GetChildren(ByVal treePath As TreePath) As IEnumerable
            ' Inside the archive, children are read and stored through the owner's nodes, so the
            ' change events are raised by the owner rather than by this model.
            If mOwner Is Nothing Then Return MyBase.GetChildren(treePath)
            Return mOwner.GetChildren(treePath)
        End Function
    End Class

End Namespace
