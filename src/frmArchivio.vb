' Browses an archive of companies, projects, machines and technical-file nodes in a lazily loaded,
' dockable tree, and turns tree actions into requests to open other windows. Whenever a level
' needs its children, the tree model calls tree_DataLoading, which builds an SQL query for that
' kind of node and hands back an open data reader. Selection, double-click, the toolbar and the
' menus all go through SelectNode or Nuovo. These never open forms themselves: they raise
' eOpenForm or eOpenHome with a parameter dictionary for the window manager to act on. ReloadTree,
' FindNode and EnsureVisibleInTree share one walker and the target fields, so the walker exists
' only after Load, and the target fields must be set before a search walk starts.
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.UI.Docking
Imports Aga.Controls.Tree
Imports Jallavik.Framework.Users
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Core.UI
Imports Jallavik.Macchine.Core.UI.Tree
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Icons

''' <summary>
''' Docked archive window. Through IWinManagerHelper, the window manager can ask it to reload the
''' tree or to reveal a record, and it can listen to eOpenForm for open requests.
''' </summary>
Public Class frmArchivio
    Inherits DockContent
    Implements IWinManagerHelper

#Region " Events "
    ''' <summary>
    ''' Carries a GUID as text and a page index. SelectNode raises it with the machine GUID and page
    ''' 0 for machine nodes, and with the library root GUID and page 1 for N01/N02 nodes.
    ''' </summary>
    Public Event eOpenHome(ByVal sGUID As String, ByVal iPagina As Integer)

    ''' <summary>
    ''' The delegate is kept in the component's Events list under the key "eOpenForm" rather than in
    ''' a field. The OnOpen helpers below read that key to skip building arguments when nobody is
    ''' subscribed.
    ''' </summary>
    Public Custom Event eOpenForm As OpenFormEventHandler(Of OpenFormEventArgs) Implements IWinManagerHelper.eOpenForm
        AddHandler(ByVal value As OpenFormEventHandler(Of OpenFormEventArgs))
            Dim oHandler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If oHandler Is Nothing Then
                Me.Events.AddHandler("eOpenForm", value)
            Else
                ' When a handler already exists, Combine builds a multicast delegate and stores it
                ' back under the same key, so every subscriber is called in the order it
                ' subscribed.
                Me.Events("eOpenForm") = CType([Delegate].Combine(oHandler, value), OpenFormEventHandler(Of OpenFormEventArgs))
            End If
        End AddHandler

        RemoveHandler(ByVal value As OpenFormEventHandler(Of OpenFormEventArgs))
            Dim oHandler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If oHandler Is Nothing Then
                Me.Events.RemoveHandler("eOpenForm", value)
            Else
                ' Remove yields Nothing once the last handler is gone. The raise block and the
                ' OnOpen guards treat that as having no subscribers.
                Me.Events("eOpenForm") = CType([Delegate].Remove(oHandler, value), OpenFormEventHandler(Of OpenFormEventArgs))
            End If
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As OpenFormEventArgs)
            ' The delegate is read at raise time. When no one is subscribed, raising the event
            ' does nothing, and the OnOpen helpers keep their default results.
            Dim oHandler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If Not oHandler Is Nothing Then
                oHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Builds the request to open a single document form for object sObject, where Guid.Empty means
    ''' no specific record. The args keep their own Parameters unless a dictionary is passed. The
    ''' shorter overloads below fill the missing arguments with Guid.Empty and Nothing.
    ''' </summary>
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, ByVal gGUID As Guid, ByVal dicPara As Generic.Dictionary(Of String, Object))
        If Not Me.Events Is Nothing AndAlso Not Me.Events("eOpenForm") Is Nothing Then
            Dim e As New OpenDocFormEventArgs(sObject, gGUID)
            If Not dicPara Is Nothing Then e.Parameters = dicPara
            RaiseEvent eOpenForm(Me, e)
        End If
    End Sub

    Protected Overridable Sub OnOpenDOC(ByVal sObject As String)
        Me.OnOpenDOC(sObject, Guid.Empty, Nothing)
    End Sub

    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, ByVal gGUID As Guid)
        Me.OnOpenDOC(sObject, gGUID, Nothing)
    End Sub

    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, ByVal dicPara As Generic.Dictionary(Of String, Object))
        Me.OnOpenDOC(sObject, Guid.Empty, dicPara)
    End Sub

    ''' <summary>
    ''' Raises the open request for a procedure form and returns the FormResult that a handler set
    ''' on the args. The event runs synchronously, so the value is read after every handler has
    ''' finished. With no subscriber the result is DialogResult.None, which Nuovo treats as "not
    ''' confirmed" and so does not reload the tree.
    ''' </summary>
    Protected Overridable Function OnOpenPRO(ByVal sObject As String, ByVal gGUID As Guid, ByVal dicPara As Generic.Dictionary(Of String, Object)) As DialogResult
        If Not Me.Events Is Nothing AndAlso Not Me.Events("eOpenForm") Is Nothing Then
            Dim e As New OpenProFormEventArgs(sObject, gGUID)
            If Not dicPara Is Nothing Then e.Parameters = dicPara
            RaiseEvent eOpenForm(Me, e)
            Return e.FormResult
        End If
        Return DialogResult.None
    End Function

    Protected Overridable Function OnOpenPRO(ByVal sObject As String) As DialogResult
        Return Me.OnOpenPRO(sObject, Guid.Empty, Nothing)
    End Function

    Protected Overridable Function OnOpenPRO(ByVal sObject As String, ByVal dicPara As Generic.Dictionary(Of String, Object)) As DialogResult
        Return Me.OnOpenPRO(sObject, Guid.Empty, dicPara)
    End Function

    Protected Overridable Function OnOpenPRO(ByVal sObject As String, ByVal gGUID As Guid) As DialogResult
        Return Me.OnOpenPRO(sObject, gGUID, Nothing)
    End Function

    ''' <summary>
    ''' Requests a management list of sObject under the parent kind sObjectParent, optionally
    ''' restricted by the row filter sFilter. The overloads pass String.Empty for any missing parent
    ''' or filter; for example, mnuManageAzienda calls it with only "Azienda" and the dictionary.
    ''' </summary>
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String, ByVal sFilter As String, ByVal dicPara As Generic.Dictionary(Of String, Object))
        If Not Me.Events Is Nothing AndAlso Not Me.Events("eOpenForm") Is Nothing Then
            Dim e As New OpenManFormEventArgs(sObject, sObjectParent, sFilter)
            If Not dicPara Is Nothing Then e.Parameters = dicPara
            RaiseEvent eOpenForm(Me, e)
        End If
    End Sub

    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String, ByVal dicPara As Generic.Dictionary(Of String, Object))
        Me.OnOpenMAN(sObject, sObjectParent, System.String.Empty, dicPara)
    End Sub

    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String)
        Me.OnOpenMAN(sObject, sObjectParent, System.String.Empty, Nothing)
    End Sub

    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal dicPara As Generic.Dictionary(Of String, Object))
        Me.OnOpenMAN(sObject, System.String.Empty, System.String.Empty, dicPara)
    End Sub
#End Region

#Region " Form Handlers "
    Private Sub FloatingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFloating.Click
        Me.DockState = DockState.Float
    End Sub

    Private Sub DockableToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDockable.Click
        ' ShowHint is the docking state this content prefers, so "Dockable" returns the window to
        ' that state from floating or tabbed mode.
        Me.DockState = Me.ShowHint
    End Sub

    Private Sub HideToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHide.Click
        ' Only hides the window; the form and its tree stay alive and can be shown again.
        Me.Hide()
    End Sub

    Private Sub AutoHideToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAutoHide.Click
        ' Auto-hide exists only for the four docked sides. In Float or Document state this click
        ' changes nothing.
        Select Case Me.DockState
            Case DockState.DockBottom
                Me.DockState = DockState.DockBottomAutoHide
            Case DockState.DockTop
                Me.DockState = DockState.DockTopAutoHide
            Case DockState.DockLeft
                Me.DockState = DockState.DockLeftAutoHide
            Case DockState.DockRight
                Me.DockState = DockState.DockRightAutoHide
        End Select
    End Sub

    Private Sub TabbedDocumentToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTabbedDocument.Click
        Me.DockState = DockState.Document
    End Sub
#End Region

#Region " Constructors "
    'Inizializzazione form
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The state column takes its icons from the 16-pixel library, which SmallImageList fetches
        ' on first use.
        colStateIco.ImageList = SmallImageList
        ' Copies the caption so the docked tab shows the same title as the window.
        Me.TabText = Me.Text

        ' Add any initialization after the InitializeComponent() call.
        If clUtente.CurrentUser.IsLogged Then
            ' The "new" and "manage" entries are enabled only for roles at or above Administrator
            ' in the enum's order, and the others copy the first entry's state. When no user is
            ' logged in, the designer defaults stay in effect.
            mnuNewAzienda.Enabled = clUtente.CurrentUser.Ruolo >= enRuoliUtente.Administrator
            mnuNewProgetto.Enabled = mnuNewAzienda.Enabled
            mnuNewMacchina.Enabled = mnuNewAzienda.Enabled
            mnuManageAzienda.Enabled = mnuNewAzienda.Enabled
            mnuManageProgetto.Enabled = mnuNewAzienda.Enabled
            mnuManageMacchina.Enabled = mnuNewAzienda.Enabled
        End If
        ' Closing the window hides it instead of disposing it, so the tree and the dataset survive
        ' between openings.
        Me.HideOnClose = True

        ' There is one model per form. Its DataLoading event is answered by tree_DataLoading,
        ' which supplies the readers the model fills nodes from.
        If tree Is Nothing Then
            tree = New BaseTreeModel()
            AddHandler tree.DataLoading, AddressOf tree_DataLoading
        End If

        ' ds is already built here because field initialisers run before the constructor body. The
        ' combo shows each company's RagioneSociale and uses its GUID as the value that
        ' comAzienda_SelectedValueChanged filters on.
        bsAziende.DataSource = ds
        bsAziende.DataMember = "Azienda"
        comAzienda.DisplayMember = "RagioneSociale"
        comAzienda.ValueMember = "GUID"
        comAzienda.DataSource = bsAziende

        ' Set last, so any SelectedValueChanged events raised while the combo is bound above are
        ' ignored by the handler.
        boInit = True
    End Sub
#End Region

#Region " Update Node section "
    ''' <summary>
    ''' Typed dataset shared by the company combo, the archive view filter and the FTRelazioniView
    ''' lookups in EnsureVisibleInTree.
    ''' </summary>
    Private ds As New Jallavik.Macchine.Datasets.cemfuDataSet
    ''' <summary>
    ''' Holds the default view of ArchivioView after the company filter has been applied or cleared.
    ''' </summary>
    Private dwAzienda As Data.DataView
    ''' <summary>
    ''' Stays False until the constructor has finished, which keeps comAzienda_SelectedValueChanged
    ''' inactive during binding.
    ''' </summary>
    Private boInit As Boolean = False
    ''' <summary>
    ''' Raised while priShowHideFilter clears the company selection.
    ''' </summary>
    Private boSuspendUpdate As Boolean = False
    ''' <summary>
    ''' Model shown by tvStruttura; it is created once in the constructor and assigned to the tree
    ''' view in Load.
    ''' </summary>
    Private tree As BaseTreeModel
    ''' <summary>
    ''' Created in Load. ReloadTree and FindNode attach their handlers to it for one walk and detach
    ''' them in Finally, so handlers never accumulate between walks.
    ''' </summary>
    Private walker As Aga.Controls.Tree.TreeViewAdvWalker

    ''' <summary>
    ''' Walker callback that reloads the children of every expanded node, or of every node when
    ''' boForceUpdate is set. It looks up the node's path in whichever model owns it and calls
    ''' GetChildren on that path. Descendants are visited only below nodes that were refreshed, so a
    ''' collapsed branch is skipped as a whole.
    ''' </summary>
    Private Sub priUpdateNodeEventHandler(ByVal sender As Object, ByVal e As Aga.Controls.Tree.ProcessNodeEventArgs)
        Dim boProcessDescendants As Boolean = False
        If (e.Node.IsExpanded Or boForceUpdate) AndAlso _
            Not e.Node.Tag Is Nothing AndAlso _
            TypeOf e.Node.Tag Is BaseNode Then
            Dim node As BaseNode = CType(e.Node.Tag, BaseNode)
            Dim oModel As ITreeModel = node.Model
            ' When the owning model is neither kind, the empty path is used, which is the same
            ' path ReloadTree uses for the top level.
            Dim path As TreePath = TreePath.Empty
            If Not oModel Is Nothing Then
                If TypeOf oModel Is BaseTreeModel Then
                    path = CType(oModel, BaseTreeModel).GetPath(node)
                ElseIf TypeOf oModel Is BaseOrderedTreeModel Then
                    ' The ordered model's GetPath takes an extra flag, passed as False here.
                    path = CType(oModel, BaseOrderedTreeModel).GetPath(node, False)
                End If

                With oModel
                    .GetChildren(path)
                End With
            End If
            ' Nodes without a BaseNode tag, or collapsed while not forced, leave this False and
            ' their subtree is not walked.
            boProcessDescendants = True
        End If
        e.ProcessDescendants = boProcessDescendants
    End Sub

    ''' <summary>
    ''' Search callback that stops the walk at the first node whose GUID equals gGUIDTarget and
    ''' stores it in nNodeTarget. If either target field is empty, it stops immediately and
    ''' nNodeTarget stays Nothing.
    ''' </summary>
    Private Sub priSearchNodeEventHandler(ByVal sender As Object, ByVal e As Aga.Controls.Tree.ProcessNodeEventArgs)
        If sOggettoTarget = String.Empty Or gGUIDTarget = Guid.Empty Then
            e.StopProcessing = True
            Return
        End If
        If Not e.Node.Tag Is Nothing AndAlso TypeOf e.Node.Tag Is BaseNode Then
            Dim nNode As BaseNode = CType(e.Node.Tag, BaseNode)
            Dim sTipo As String = nNode.GroupName

            If nNode.GUID = gGUIDTarget Then
                e.StopProcessing = True
                nNodeTarget = e.Node
                Return
            End If
            ' For targets other than Macchina and FascicoloTecnico, the walk does not go below a
            ' node of the target's own group that did not match. For example, when searching for a
            ' Progetto, the machines under other projects are not visited. For the two excluded
            ' kinds, ProcessDescendants keeps the walker's own value.
            If Not sOggettoTarget = "Macchina" And Not sOggettoTarget = "FascicoloTecnico" Then
                If sTipo = sOggettoTarget Then
                    e.ProcessDescendants = False
                Else
                    e.ProcessDescendants = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Window-manager entry. "Norma" is ignored; any other object, including empty or "*", reloads
    ''' the whole tree. gGUID is not used, and every path returns False.
    ''' </summary>
    Public Function ReloadTree(ByVal sOggetto As String, ByVal gGUID As Guid) As Boolean Implements IWinManagerHelper.ReloadTree
        If sOggetto = "Norma" Then
            Return False
        Else
            If String.IsNullOrEmpty(sOggetto) Or sOggetto = "*" Then
                Me.ReloadTree()
                Return False
            Else
                Me.ReloadTree()
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Reloads the top level, then walks the tree with the update handler so that every expanded
    ''' branch refetches its children. Before Load the walker is Nothing, and the Finally guard
    ''' handles that case. Exceptions from loading or walking are swallowed.
    ''' </summary>
    Public Sub ReloadTree()
        Dim oUpdateEventHandler As New Aga.Controls.Tree.ProcessNodeEventHandler(AddressOf priUpdateNodeEventHandler)
        Try
            tree.GetChildren(Aga.Controls.Tree.TreePath.Empty)

            'Cicla su tutti i nodi e guarda quelli che sono gia espansi
            'Se espansi, ne aggiorna i figli
            AddHandler walker.ProcessNode, oUpdateEventHandler
            walker.ProcessTree()
        Catch ex As Exception

        Finally
            ' Detaching the handler matters because FindNode reuses the same walker; a leftover
            ' update handler would refetch data during every later search.
            If Not walker Is Nothing Then RemoveHandler walker.ProcessNode, oUpdateEventHandler
            oUpdateEventHandler = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only a tree node that belongs to this form's tree view and returns False for
    ''' anything else. Setting SelectedNode raises SelectionChanged, which opens the node's window
    ''' through SelectNode, so the assignment is skipped when the node is already selected.
    ''' </summary>
    Public Function EnsureVisibleInTree(ByVal nObject As Object) As Boolean Implements IWinManagerHelper.EnsureVisibleInTree
        'Cerca un oggetto dato nella struttura, seleziona e porta in view
        Dim boFound As Boolean = False
        If Not nObject Is Nothing AndAlso TypeOf nObject Is Aga.Controls.Tree.TreeNodeAdv Then
            Dim nAdv As Aga.Controls.Tree.TreeNodeAdv = CType(nObject, Aga.Controls.Tree.TreeNodeAdv)
            If nAdv.Tree Is Me.tvStruttura Then
                If Not (Me.tvStruttura.SelectedNode Is nAdv) Then Me.tvStruttura.SelectedNode = nAdv
                Me.tvStruttura.EnsureVisible(nAdv)
                boFound = True
            End If
        End If
        Return boFound
    End Function

    ''' <summary>
    ''' Reveals the record identified by sOggetto and gGUID. If it is already selected, the tree
    ''' only scrolls to it. Otherwise the top level is reloaded and the loaded nodes are searched
    ''' with FindNode. If that fails, a stack of ancestor GUIDs built from FTRelazioniView is
    ''' descended from the root. The result is True only for the first two routes; the stack route
    ''' may still select a node while returning False.
    ''' </summary>
    Public Function EnsureVisibleInTree(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal boEventi As Boolean, ByVal boEspandi As Boolean) As Boolean Implements IWinManagerHelper.EnsureVisibleInTree
        'Cerca un oggetto dato nella struttura, seleziona e porta in view
        Dim boFound As Boolean = False

        If sOggetto <> "Norma" Then
            ' This fast path neither reloads nor changes Tag, so no window is reopened.
            If Not Me.tvStruttura.SelectedNode Is Nothing AndAlso _
               Not Me.tvStruttura.SelectedNode.Tag Is Nothing AndAlso _
               TypeOf Me.tvStruttura.SelectedNode.Tag Is BaseNode AndAlso _
               CType(Me.tvStruttura.SelectedNode.Tag, BaseNode).GUID = gGUID Then
                Me.tvStruttura.EnsureVisible(tvStruttura.SelectedNode)
                Return True
            End If

            ' Cleared so that a target left over from an earlier search cannot be selected in step
            ' 5.
            nNodeTarget = Nothing

            Me.tree.GetChildren(Aga.Controls.Tree.TreePath.Empty)
            ' Rows.Find searches the table's primary key, so the table must define one. FindNode
            ' runs only when ds already holds the row, which implies the node may already be
            ' loaded.
            If ds.Tables.Contains(sOggetto) AndAlso ds.Tables(sOggetto).Rows.Find(gGUID) IsNot Nothing Then
                boFound = Me.FindNode(sOggetto, gGUID)
            End If

            If Not boFound Then
                Dim gAzienda As Guid = Guid.Empty

                Dim nNode As Aga.Controls.Tree.TreeNodeAdv
                Dim drPari As Jallavik.Macchine.Datasets.cemfuDataSet.FTRelazioniViewRow
                Dim stkPari As New Generic.Stack(Of Guid)

                '------------------------------------------------------------------------------------
                '1) carica FT e tutti i parents
                'attenzione nel caso di FT generiche...
                Using ad As New Jallavik.Macchine.Datasets.cemfuDataSetTableAdapters.FTRelazioniViewTableAdapter
                    ' Chooses the relation rows by target kind. For Azienda no query runs: the
                    ' relations are cleared and only the company GUID is kept. A project or
                    ' machine usually yields several rows, and any other object is looked up as a
                    ' technical-file document.
                    Select Case sOggetto
                        Case "Azienda"
                            gAzienda = gGUID
                            ds.FTRelazioniView.Clear()
                        Case "Progetto"
                            ad.FillByProgettoGUID(ds.FTRelazioniView, gGUID)
                        Case "Macchina"
                            ad.FillByMacchinaGUID(ds.FTRelazioniView, gGUID)
                        Case Else
                            'FT
                            ad.FillByDocGUID(ds.FTRelazioniView, gGUID)
                    End Select
                End Using

                drPari = Nothing
                ' With exactly one relation row of an FT target that has a machine, the FT ancestors
                ' inside that machine are pushed too. Otherwise only the first row's company,
                ' project and machine are used.
                If ds.FTRelazioniView.Rows.Count = 1 AndAlso sOggetto <> "Progetto" AndAlso sOggetto <> "Macchina" Then
                    ' A single row for a document that has a machine means the document sits in
                    ' that machine's nested-set hierarchy. All of the machine's relation rows are
                    ' loaded, and the rows whose interval encloses the target's are selected,
                    ' including the target itself.
                    If Not ds.FTRelazioniView.Item(0).IsGUIDMacchinaNull Then
                        Dim gPari As Guid = ds.FTRelazioniView.Item(0).GUIDMacchina
                        Dim iNodoSX As Integer
                        Dim iNodoDX As Integer
                        Dim drTutti As Jallavik.Macchine.Datasets.cemfuDataSet.FTRelazioniViewRow()

                        iNodoSX = ds.FTRelazioniView.Item(0).NodoSX
                        iNodoDX = ds.FTRelazioniView.Item(0).NodoDX

                        Using ad As New Jallavik.Macchine.Datasets.cemfuDataSetTableAdapters.FTRelazioniViewTableAdapter
                            ' Fills the same table that was just read. NodoSX and NodoDX were
                            ' copied first because the row objects may be replaced.
                            ad.FillByMacchinaGUID(ds.FTRelazioniView, gPari)
                        End Using

                        ' Nested-set ancestor test. For a target with SX=5 and DX=6, a parent with
                        ' 2..9 and a root with 1..20, all three match, sorted SX descending:
                        ' target, parent, root.
                        drTutti = CType(ds.FTRelazioniView.Select(" NodoSX <= " & iNodoSX & " AND NodoDX >= " & iNodoDX, " NodoSX DESC "), Jallavik.Macchine.Datasets.cemfuDataSet.FTRelazioniViewRow())

                        '1.5) cicla sui nodi della transaction tree aggiungendovi i pari nell'ordine inverso
                        For Each drPari In drTutti
                            ' Pushing target, then parent, then root leaves the root above the
                            ' target. The company, project and machine pushed later end up even
                            ' higher, so the pop order is company, project, machine, root, parent,
                            ' target.
                            stkPari.Push(drPari.GUID)
                        Next

                        ' The first row has the largest NodoSX, which is the target itself, so its
                        ' company, project and machine columns drive step 2.
                        If drTutti.Length > 0 Then drPari = drTutti(0)
                    End If
                ElseIf ds.FTRelazioniView.Rows.Count > 0 Then
                    drPari = CType(ds.FTRelazioniView.Rows(0), Jallavik.Macchine.Datasets.cemfuDataSet.FTRelazioniViewRow)
                End If

                ' When drPari stays Nothing only a company target is pushed; otherwise nothing is
                ' expanded and no node is selected.
                If Not drPari Is Nothing Then
                    ' The company always comes from the row and replaces any GUID set in the
                    ' Select Case.
                    gAzienda = drPari.GUIDAzienda
                    '2) inserisce nello stack i GUID della gerarchia, dal progetto alla FT:
                    'con le FT non escludere quelle HID perche' se non sono gia' state caricate non lo sono mai
                    'e quindi non vi sono selezionate

                    If Not drPari.IsGUIDMacchinaNull Then stkPari.Push(drPari.GUIDMacchina)
                    ' A line GUID is pushed only when it differs from the row's machine GUID. This
                    ' places the line above the machine, so the descent passes through the line
                    ' node before reaching the machine.
                    If Not drPari.IsGUIDLineaNull Then
                        If drPari.GUIDLinea <> drPari.GUIDMacchina Then
                            stkPari.Push(drPari.GUIDLinea)
                            stkPari.Push(drPari.GUIDLinea)
                        End If
                    End If
                    If Not drPari.IsGUIDProgettoNull Then stkPari.Push(drPari.GUIDProgetto)
                    ' Pushed last, so the company is popped first and matched among the root's
                    ' children.
                    stkPari.Push(drPari.GUIDAzienda)
                ElseIf gAzienda <> Guid.Empty Then
                    stkPari.Push(gAzienda)
                End If

                '3) spinge l'azienda in cima allo stack
                nNode = Me.tvStruttura.Root

                ' Each popped GUID is searched only among the children of the current node. On a
                ' match the node is expanded, which makes the model load its children, and the
                ' descent moves into it. On a miss the current node stays put and the next GUID is
                ' tried at the same level.
                While stkPari.Count > 0
                    '4) inizia dall'azienda e scala via via verso il basso, nei nodi in stack
                    Dim gPare As Guid = stkPari.Pop

                    ' Reset for every pop, so after the loop nNodeTarget reflects only the last
                    ' GUID popped, which is the bottom of the stack.
                    Me.nNodeTarget = Nothing

                    For Each child As Aga.Controls.Tree.TreeNodeAdv In nNode.Children
                        If Not child.Tag Is Nothing AndAlso TypeOf child.Tag Is BaseNode AndAlso CType(child.Tag, BaseNode).GUID = gPare Then
                            Me.nNodeTarget = child
                            Exit For
                        End If
                    Next

                    If Not Me.nNodeTarget Is Nothing Then
                        ' The target itself is not expanded here; step 5 expands it only when
                        ' boEspandi is set.
                        If gPare <> gGUID Then Me.nNodeTarget.Expand()
                        nNode = Me.nNodeTarget
                    End If

                    '------------------------------------------------------------------------------------

                End While
            End If
        Else
            ' "Norma" records are not part of this tree, so nothing is touched.
            Return False
        End If

        '5) seleziona e porta in view il nodo target se lo trova
        If Not Me.nNodeTarget Is Nothing Then

            ' The marker "!" makes SelectNode skip opening windows while the selection is changed
            ' in code. SetButtons still runs from SelectionChanged.
            If Not boEventi Then
                Me.tvStruttura.Tag = "!"
            Else
                Me.tvStruttura.Tag = String.Empty
            End If

            ' Failures while selecting or expanding are swallowed, and the Tag reset below still
            ' runs.
            Try
                Me.tvStruttura.SelectedNode = Me.nNodeTarget
                Me.tvStruttura.EnsureVisible(Me.nNodeTarget)
                If boEspandi Then Me.nNodeTarget.Expand()
            Catch ex As Exception

            End Try
        End If

        ' Always reset, whichever path was taken, so that later user selections open their windows
        ' again.
        Me.tvStruttura.Tag = String.Empty

        Return boFound
    End Function

    ''' <summary>
    ''' Searches the whole loaded tree without refreshing it.
    ''' </summary>
    Protected Function FindNode(ByVal sOggetto As String, ByVal gGUID As Guid) As Boolean
        'Ricerca a partire da tutto l'albero
        Return Me.FindNode(sOggetto, gGUID, False, Nothing)
    End Function

    ''' <summary>
    ''' Stores the target in the fields read by priSearchNodeEventHandler, then walks either the
    ''' whole tree or only rootNode's branch. With boReload the update handler is attached first, so
    ''' each node's children are refetched before the search handler judges that node. The result is
    ''' whether nNodeTarget was set, and both handlers are detached in Finally.
    ''' </summary>
    Protected Function FindNode(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal boReload As Boolean, ByVal rootNode As Aga.Controls.Tree.TreeNodeAdv) As Boolean
        Dim boFound As Boolean = False

        Me.sOggettoTarget = sOggetto
        Me.gGUIDTarget = gGUID

        Dim oUpdateEventHandler As Aga.Controls.Tree.ProcessNodeEventHandler = Nothing

        If boReload Then
            oUpdateEventHandler = New Aga.Controls.Tree.ProcessNodeEventHandler(AddressOf priUpdateNodeEventHandler)
            AddHandler walker.ProcessNode, oUpdateEventHandler
        End If

        Dim oSearchNodeEventHandler As New Aga.Controls.Tree.ProcessNodeEventHandler(AddressOf priSearchNodeEventHandler)
        AddHandler walker.ProcessNode, oSearchNodeEventHandler
        Try
            ' Cleared just before the walk so that only a match from this walk counts.
            Me.nNodeTarget = Nothing

            If rootNode Is Nothing Then
                walker.ProcessTree()
            Else
                walker.ProcessBranch(rootNode)
            End If

            boFound = Not Me.nNodeTarget Is Nothing
        Catch ex As Exception

        Finally
            If Not oUpdateEventHandler Is Nothing Then
                RemoveHandler walker.ProcessNode, oUpdateEventHandler
                oUpdateEventHandler = Nothing
            End If
            RemoveHandler walker.ProcessNode, oSearchNodeEventHandler
            oSearchNodeEventHandler = Nothing
        End Try

        Return boFound
    End Function
#End Region

#Region " Toolbar IAB "

    ''' <summary>
    ''' Creates the child of the selected node. Azienda creates a Progetto, Progetto or
    ''' ListaComponenti creates a Macchina, and S10, S20, S40, S50 and S60 create a FascicoloTecnico
    ''' with a Tipo. Any other group, S30 included, or no selection, creates an Azienda without
    ''' parameters.
    ''' </summary>
    Public Sub Nuovo()
        If Not Me.tvStruttura.SelectedNode Is Nothing AndAlso _
           Not Me.tvStruttura.SelectedNode.Tag Is Nothing AndAlso _
           TypeOf Me.tvStruttura.SelectedNode.Tag Is BaseNode Then

            Dim dicPara As New Generic.Dictionary(Of String, Object)
            Dim nNode As BaseNode = CType(Me.tvStruttura.SelectedNode.Tag, BaseNode)

            If TypeOf nNode Is NodeOrderedFT Then
                ' The parent passed as GUIDP depends on the node: ordered technical-file nodes
                ' pass their GUIDRoot, component lists pass their project's GUID, and all others
                ' pass their own GUID.
                dicPara.Add("GUIDP", nNode.GUIDRoot)
            ElseIf TypeOf nNode Is NodeComponenti Then
                dicPara.Add("GUIDP", CType(nNode, NodeComponenti).Progetto.GUID)
            Else
                dicPara.Add("GUIDP", nNode.GUID)
            End If

            Select Case nNode.GroupName
                Case "Azienda"
                    Me.Nuovo("Progetto", dicPara)
                Case "Progetto", "ListaComponenti"
                    Me.Nuovo("Macchina", dicPara)
                Case "S10", "S20", "S40", "S50", "S60"
                    Dim sGr As String = nNode.GroupName
                    ' The Tipo suffix depends on whether the global "Direttiva" GUID equals the
                    ' one registered as "98/37/CE": equal gives the "1" codes, otherwise the "2"
                    ' codes. S60 maps to CKL either way.
                    Dim gDir As Guid = BaseApp.Current.GlobalGUID("Direttiva")

                    If gDir = BaseApp.Current.GlobalGUID("98/37/CE") Then
                        Select Case sGr
                            Case "S10"
                                dicPara.Add("Tipo", "AS1")
                            Case "S20"
                                dicPara.Add("Tipo", "DC1")
                            Case "S40"
                                dicPara.Add("Tipo", "MC1")
                            Case "S50"
                                dicPara.Add("Tipo", "AX1")
                            Case "S60"
                                dicPara.Add("Tipo", "CKL")
                        End Select

                    Else
                        Select Case sGr
                            Case "S10"
                                dicPara.Add("Tipo", "AS2")
                            Case "S20"
                                dicPara.Add("Tipo", "DC2")
                            Case "S40"
                                dicPara.Add("Tipo", "MC2")
                            Case "S50"
                                dicPara.Add("Tipo", "AX2")
                            Case "S60"
                                dicPara.Add("Tipo", "CKL")
                        End Select
                    End If
                    Me.Nuovo("FascicoloTecnico", dicPara)
                Case Else
                    Me.Nuovo("Azienda")
            End Select
        Else
            Me.Nuovo("Azienda")
        End If
    End Sub

    Public Sub Nuovo(ByVal sOggetto As String)
        Me.Nuovo(sOggetto, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the procedure form and reloads the whole tree only when it returns OK, so a cancelled
    ''' or unhandled request leaves the tree untouched.
    ''' </summary>
    Public Sub Nuovo(ByVal sOggetto As String, ByRef dicPara As Generic.Dictionary(Of String, Object))
        If Me.OnOpenPRO(sOggetto, dicPara) = DialogResult.OK Then Me.ReloadTree()
    End Sub


#End Region

#Region " Image List "
    ''' <summary>
    ''' Caches for the two icon libraries; each is filled on first access and then reused.
    ''' </summary>
    Private il16 As ImageList = Nothing
    Private il32 As ImageList = Nothing

    ''' <summary>
    ''' Fetched from the icon manager on first use. Being Overridable, a derived form can supply
    ''' another list.
    ''' </summary>
    Protected Overridable ReadOnly Property SmallImageList() As ImageList
        Get
            If il16 Is Nothing Then il16 = absIconManager.Current.Library(enIconSize.x16)
            Return il16
        End Get
    End Property

    Protected Overridable ReadOnly Property LargeImageList() As ImageList
        Get
            If il32 Is Nothing Then il32 = absIconManager.Current.Library(enIconSize.x32)
            Return il32
        End Get
    End Property
#End Region

#Region " toolbar combo section "
    ''' <summary>
    ''' Applies the saved filter setting. When the filter is hidden, the company selection is
    ''' cleared, which through SelectedValueChanged removes the archive row filter, and the tree
    ''' loses its top margin. When shown, the tree gets a 3-pixel top margin. The label and combo
    ''' visibility follow the setting.
    ''' </summary>
    Private Sub priShowHideFilter()
        If My.Settings.frmArchivioShowFilter = False Then
            Me.boSuspendUpdate = True
            Me.comAzienda.SelectedIndex = -1
            Me.tvStruttura.Margin = New Padding(0)
            Me.boSuspendUpdate = False
        Else
            Me.tvStruttura.Margin = New Padding(0, 3, 0, 0)
        End If

        Me.labAzienda.Visible = My.Settings.frmArchivioShowFilter
        Me.comAzienda.Visible = Me.labAzienda.Visible
    End Sub

    ''' <summary>
    ''' Builds a refresh command named "Refresh" + object + "TableForTree", with "(guid)" appended
    ''' when a GUID is given. For example, "Azienda" with Guid.Empty gives
    ''' "RefreshAziendaTableForTree". Rows for the object set are upserted without clearing first,
    ''' while the Statistiche set is cleared before each fill.
    ''' </summary>
    Private Function priCreateCommand(ByVal sOggetto As String, ByVal gGUID As Guid) As DataObjectCommand
        Dim com As DataObjectCommand = Nothing
        Dim sCom As String = "Refresh" & sOggetto & "TableForTree"

        If gGUID = Guid.Empty Then
            com = New DataObjectCommand(sCom, Nothing, {sOggetto, "Statistiche"})
        Else
            sCom &= "(" & gGUID.ToString & ")"
            com = New DataObjectCommand(sCom, gGUID, {sOggetto, "Statistiche"})
        End If

        com.LoadParameters(System.String.Empty).ClearBeforeFill = False
        com.LoadParameters(System.String.Empty).FillLoadOption = Data.LoadOption.Upsert
        com.LoadParameters("Statistiche").ClearBeforeFill = True
        com.LoadParameters("Statistiche").FillLoadOption = Data.LoadOption.Upsert

        Return com
    End Function
#End Region

#Region " Proprieta' "
    ''' <summary>
    ''' Result slot shared by priSearchNodeEventHandler, FindNode and EnsureVisibleInTree; each
    ''' search clears it first.
    ''' </summary>
    Private nNodeTarget As Aga.Controls.Tree.TreeNodeAdv
    ''' <summary>
    ''' When True, priUpdateNodeEventHandler refreshes collapsed nodes as well as expanded ones.
    ''' </summary>
    Private boForceUpdate As Boolean = False
    ''' <summary>
    ''' Together with gGUIDTarget, set by FindNode for the search handler. If either is empty, the
    ''' search stops at the first node.
    ''' </summary>
    Private sOggettoTarget As String = String.Empty
    Private gGUIDTarget As Guid = Guid.Empty
#End Region


#Region " Eventi "
    ''' <summary>
    ''' The model and walker are attached here rather than in the constructor, so the tree view
    ''' exists with its final layout. ReloadTree and FindNode depend on the walker created here.
    ''' </summary>
    Private Sub frmArchivio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.tvStruttura.Model = Me.tree
        Me.walker = New Aga.Controls.Tree.TreeViewAdvWalker(Me.tvStruttura)

        Me.priShowHideFilter()
    End Sub

    ''' <summary>
    ''' Unchecks every check-on-click item, then checks the one matching the new state. For example,
    ''' DockLeftAutoHide checks mnuAutoHide. States not listed here leave every item unchecked.
    ''' </summary>
    Private Sub frmArchivio_DockStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DockStateChanged
        Dim mnu As System.Windows.Forms.ToolStripItem
        Dim mnuChk As System.Windows.Forms.ToolStripMenuItem

        For Each mnu In Me.ContextMenuDock.Items
            If TypeOf mnu Is System.Windows.Forms.ToolStripMenuItem Then
                mnuChk = CType(mnu, System.Windows.Forms.ToolStripMenuItem)
                If mnuChk.CheckOnClick Then mnuChk.Checked = False
            End If
        Next

        Select Case Me.DockState
            Case Docking.DockState.Document
                Me.mnuTabbedDocument.Checked = True
            Case Docking.DockState.Float
                Me.mnuFloating.Checked = True
            Case Docking.DockState.DockLeftAutoHide, Docking.DockState.DockRightAutoHide, Docking.DockState.DockBottomAutoHide, Docking.DockState.DockTopAutoHide
                Me.mnuAutoHide.Checked = True
            Case Docking.DockState.DockLeft, Docking.DockState.DockRight, Docking.DockState.DockBottom, Docking.DockState.DockTop
                Me.mnuDockable.Checked = True
        End Select
    End Sub

    Private Sub frmArchivio_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' se non ho staccato dalla sorgente, la finestre in sorgente (MDI): anche se hide viene chiusa poi
        Me.comAzienda.DataSource = Nothing
    End Sub

    ''' <summary>
    ''' Filters ArchivioView by the selected company's GUID, or removes the filter when nothing is
    ''' selected. The handler does nothing before the constructor finishes and after the combo has
    ''' been detached on closing.
    ''' </summary>
    Private Sub comAzienda_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comAzienda.SelectedValueChanged
        If Me.boInit AndAlso Not Me.comAzienda.DataSource Is Nothing Then
            If Me.comAzienda.SelectedIndex >= 0 Then
                Me.ds.ArchivioView.DefaultView.RowFilter = "AziendaGUID = '" & Me.comAzienda.SelectedValue.ToString & "'"
                Me.dwAzienda = Me.ds.ArchivioView.DefaultView
            Else
                Me.ds.ArchivioView.DefaultView.RowFilter = Nothing
                Me.dwAzienda = Me.ds.ArchivioView.DefaultView
            End If
        End If
    End Sub

    Private Sub mnuShowFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowFilter.Click
        My.Settings.frmArchivioShowFilter = Me.mnuShowFilter.Checked
        My.Settings.Save()
        Me.priShowHideFilter()
        ' Keeps the two settings opposite. For example, turning the filter on while grouping by
        ' company is also on switches grouping off, unchecks its menu and saves again.
        If My.Settings.frmArchivioShowFilter = My.Settings.frmArchivioGroupAziende Then
            My.Settings.frmArchivioGroupAziende = Not My.Settings.frmArchivioShowFilter
            Me.mnuGroupAziende.Checked = My.Settings.frmArchivioGroupAziende
            My.Settings.Save()
        End If
    End Sub

    Private Sub mnuGroupAziende_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupAziende.Click
        My.Settings.frmArchivioGroupAziende = Me.mnuGroupAziende.Checked
        My.Settings.Save()
    End Sub

    Private Sub mnuGroupProgetti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupProgetti.Click
        My.Settings.frmArchivioGroupProgetti = Me.mnuGroupProgetti.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Supplies the reader for one tree level. A Nothing node means the top level, and companies
    ''' are loaded. Otherwise the node's group picks the child query and its parameters. The
    ''' connection is opened here and handed to the reader, and any failure cancels the load.
    ''' </summary>
    Private Sub tree_DataLoading(ByVal sender As Object, ByVal e As Jallavik.Macchine.Core.UI.Tree.BaseTreeModelDataLoadingEventArgs)
        Dim oConn As System.Data.SqlClient.SqlConnection = Nothing

        Try
            Dim sCom As String = System.String.Empty
            Dim dicPara As Generic.Dictionary(Of String, Object) = Nothing
            If e.Node Is Nothing Then
                'Aziende
                Dim sProg As String = System.String.Empty

                ' The {0} slot receives the TotaleProgettiPermessi column chosen below by role,
                ' before String.Format at the end of this branch.
                sCom = "SELECT     Azienda.GUID, Azienda.RagioneSociale, Azienda.Tel, Azienda.Stato, Statistiche.dtModifica, " & _
                                  "          (SELECT COUNT(Progetto.GUID) FROM Progetto WHERE Progetto.GUIDP_Azienda = Azienda.GUID) AS TotaleProgetti, " & _
                                  "          {0} " & _
                                   "FROM      Azienda INNER JOIN Statistiche ON Azienda.GUID = Statistiche.GUID " & _
                                   "ORDER BY Azienda.RagioneSociale"

                If clUtente.CurrentUser.IsLogged Then
                    Select Case clUtente.CurrentUser.Ruolo
                        ' Users with no role or not logged in get 0, Operator and higher get -1,
                        ' and a Guest gets a count limited to the projects listed in their
                        ' EditProgetto authorization.
                        Case enRuoliUtente.Nothing
                            sProg = "0 AS TotaleProgettiPermessi"
                        Case enRuoliUtente.Guest
                            Dim sSubSel As String = String.Empty
                            Dim auth As clAutorizzazioneUtente = clUtente.CurrentUser.GetAuthorization(enumAuthorizations.EditProgetto)
                            If Not auth Is Nothing Then
                                Dim dic As Generic.Dictionary(Of System.Guid, enValoreAutorizzazione) = auth.GetGUIDDictionary
                                If Not dic Is Nothing Then
                                    ' Builds a quoted list from the authorized GUIDs; two GUIDs g1
                                    ' and g2 give 'g1', 'g2' inside IN (...). With no GUIDs the
                                    ' count column falls back to 0.
                                    For Each g As Guid In dic.Keys
                                        If sSubSel = String.Empty Then
                                            sSubSel = "'" & g.ToString & "'"
                                        Else
                                            sSubSel &= ", '" & g.ToString & "'"
                                        End If
                                    Next
                                End If
                            End If
                            If String.IsNullOrEmpty(sSubSel) Then
                                sProg = "0 AS TotaleProgettiPermessi"
                            Else
                                sProg = "(SELECT COUNT(Progetto.GUID) FROM Progetto WHERE Progetto.GUIDP_Azienda = Azienda.GUID AND Progetto.GUID IN (" & sSubSel & ")) AS TotaleProgettiPermessi"
                            End If
                        Case enRuoliUtente.Operator
                            sProg = "-1 AS TotaleProgettiPermessi"
                        Case enRuoliUtente.Administrator, enRuoliUtente.Programmer, enRuoliUtente.Root
                            sProg = "-1 AS TotaleProgettiPermessi"
                    End Select
                Else
                    sProg = "0 AS TotaleProgettiPermessi"
                End If
                sCom = String.Format(sCom, sProg)
            Else
                ' The group name is lower-cased, so the cases below match regardless of how the
                ' model spells it.
                Dim sTipoNodo As String = e.Node.GroupName.ToLowerInvariant

                Select Case sTipoNodo
                    Case "azienda"
                        sCom = "SELECT     Progetto.GUID, Progetto.GUIDP_Azienda, Progetto.CI, Progetto.Stato, Progetto.flLinea, Statistiche.dtModifica " & _
                                "FROM       Progetto INNER JOIN Statistiche ON Progetto.GUID = Statistiche.GUID " & _
                                "WHERE      Progetto.GUIDP_Azienda = @GUIDParent " & _
                                "ORDER BY Progetto.CI"

                        dicPara = New Generic.Dictionary(Of String, Object)(1)
                        dicPara.Add("@GUIDParent", e.Node.GUID)
                    Case "progetto"
                        ' Lists only the project's top-level machines and its lines, so component
                        ' machines are reached through a line's ListaComponenti node instead.
                        sCom = "SELECT     Macchina.GUID, Macchina.GUIDP_Progetto, Macchina.CI, Macchina.Stato, Macchina.Tipo, Macchina.Matricola, Macchina.Revisione, Macchina.flLinea, Macchina.GUIDP_Macchina, Macchina.TipoProdotto, Statistiche.dtModifica " & _
                                "FROM       Macchina INNER JOIN Statistiche ON Macchina.GUID = Statistiche.GUID " & _
                                "WHERE      (Macchina.GUIDP_Progetto = @GUIDParent) AND ((Macchina.GUIDP_Macchina Is NULL) Or (Macchina.flLinea = 1)) " & _
                                "ORDER BY Macchina.CI"

                        dicPara = New Generic.Dictionary(Of String, Object)(1)
                        dicPara.Add("@GUIDParent", e.Node.GUID)
                    Case "listacomponenti"
                        ' The parameter is the parent node's GUID, the line machine, and the query
                        ' returns the non-line machines whose parent machine is that line.
                        sCom = "SELECT     Macchina.GUID, Macchina.GUIDP_Progetto, Macchina.CI, Macchina.Stato, Macchina.Tipo, Macchina.Matricola, Macchina.Revisione, Macchina.flLinea, Macchina.GUIDP_Macchina, Macchina.TipoProdotto, Statistiche.dtModifica " & _
                               "FROM       Macchina INNER JOIN Statistiche ON Macchina.GUID = Statistiche.GUID " & _
                               "WHERE      (Macchina.GUIDP_Macchina = @GUIDParent) AND (Macchina.flLinea = 0) " & _
                               "ORDER BY Macchina.CI"

                        dicPara = New Generic.Dictionary(Of String, Object)(1)
                        dicPara.Add("@GUIDParent", e.Node.Parent.GUID)
                    Case "macchina"
                        ' Nested-set query counting the rows whose interval encloses each node. A
                        ' count of 1 means only the node itself, so just the machine's top-level
                        ' technical-file nodes are returned, at depth 0. Rows with Stato 'HID' are
                        ' left out.
                        sCom = "SELECT     node.GUID, node.Tipo, node.CI, node.NodoSX, node.NodoDX, node.Stato, node.Revisione, node.Titolo, statistiche.dtModifica, " & _
                                    "(COUNT(parent.GUID) - 1) AS depth " & _
                            "FROM       FascicoloTecnico AS node INNER JOIN Statistiche ON node.GUID = Statistiche.GUID, " & _
                                    "FascicoloTecnico AS parent " & _
                            "WHERE      ( node.GUIDP_Macchina = @GUIDParent AND parent.GUIDP_Macchina = @GUIDParent ) AND " & _
                                    "( node.Stato is NULL OR node.Stato <> 'HID' ) AND " & _
                                    "( node.NodoSX BETWEEN parent.NodoSX AND parent.NodoDX ) " & _
                            "GROUP BY   node.GUID, node.Tipo, node.CI, node.NodoSX, node.NodoDX, node.Stato, node.Revisione, node.Titolo, statistiche.dtModifica " & _
                            "HAVING     COUNT(parent.GUID) = 1 ORDER BY   depth, node.NodoSX "

                        dicPara = New Generic.Dictionary(Of String, Object)(1)
                        dicPara.Add("@GUIDParent", e.Node.GUID)
                    Case Else
                        ' Group names not matched above are handled only for ordered
                        ' technical-file nodes. For any other node sCom stays empty; executing it
                        ' fails, and the catch cancels the load.
                        If TypeOf e.Node Is NodeOrderedFT Then
                            Dim nNodeOrdered As NodeOrderedFT = CType(e.Node, NodeOrderedFT)
                            ' Restricts the rows to the parent's interval and keeps those enclosed
                            ' by exactly @parentdepth rows. A top-level parent has Depth 0, and
                            ' its direct children are enclosed by themselves, the parent and
                            ' nothing else, giving a count of 2, which is 0 + 2.
                            sCom = "SELECT     node.GUID, node.Tipo, node.CI, node.NodoSX, node.NodoDX, node.Stato, node.Revisione, node.Titolo, statistiche.dtModifica, " & _
                                        "(COUNT(parent.GUID) - 1) AS depth " & _
                                "FROM       FascicoloTecnico AS node INNER JOIN Statistiche ON node.GUID = Statistiche.GUID, " & _
                                        "FascicoloTecnico AS parent " & _
                                "WHERE      ( node.GUIDP_Macchina = @GUIDParent AND parent.GUIDP_Macchina = @GUIDParent ) AND " & _
                                        "( node.NodoSX > @parentnodosx AND node.NodoDX < @parentnododx) AND " & _
                                        "( node.Stato is NULL OR node.Stato <> 'HID' ) AND " & _
                                        "( node.NodoSX BETWEEN parent.NodoSX AND parent.NodoDX ) " & _
                                "GROUP BY   node.GUID, node.Tipo, node.CI, node.NodoSX, node.NodoDX, node.Stato, node.Revisione, node.Titolo, statistiche.dtModifica " & _
                                "HAVING     COUNT(parent.GUID) = @parentdepth ORDER BY   depth, node.NodoSX "

                            dicPara = New Generic.Dictionary(Of String, Object)(4)
                            ' GUIDRoot is compared with GUIDP_Macchina, so it identifies the
                            ' machine that owns the hierarchy.
                            dicPara.Add("@GUIDParent", nNodeOrdered.GUIDRoot)
                            dicPara.Add("@parentdepth", nNodeOrdered.Depth + 2)
                            dicPara.Add("@parentnodosx", nNodeOrdered.NodoSX)
                            dicPara.Add("@parentnododx", nNodeOrdered.NodoDX)
                        End If
                End Select
            End If

            ' Every load opens its own connection from the connection named "Tree Refresh".
            oConn = New System.Data.SqlClient.SqlConnection(BaseApp.Current.ConnectionMan.MyConnection("Tree Refresh").ConnectionString)
            oConn.Open()
            Dim oCom As New System.Data.SqlClient.SqlCommand(sCom, oConn)
            If Not dicPara Is Nothing Then
                For Each s As String In dicPara.Keys
                    ' AddWithValue infers each SQL type from the value's runtime type, such as
                    ' Guid or Integer.
                    oCom.Parameters.AddWithValue(s, dicPara.Item(s))
                Next
            End If

            ' CloseConnection hands oConn to the reader: whoever consumes e.DataReader must close
            ' it, and that also closes the connection. On any failure the load is cancelled with
            ' no reader, and the connection is closed here.
            e.DataReader = oCom.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
            e.Cancel = False
        Catch ex As Exception
            If Not oConn Is Nothing Then oConn.Dispose()
            e.DataReader = Nothing
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Selected rows, whether the tree is focused or not, use the application's back colour; the
    ''' focused selection also draws its text in the form's fore colour.
    ''' </summary>
    Private Sub tvStruttura_DrawControl(ByVal sender As Object, ByVal e As Aga.Controls.Tree.NodeControls.DrawEventArgs) Handles tvStruttura.DrawControl
        If e.Context.DrawSelection = Aga.Controls.Tree.DrawSelectionMode.Active Or e.Context.DrawSelection = Aga.Controls.Tree.DrawSelectionMode.Inactive Then
            If e.Context.DrawSelection = Aga.Controls.Tree.DrawSelectionMode.Active Then
                e.BackgroundBrush = New Drawing.SolidBrush(BaseApp.Current.BackColor)
                e.TextColor = Me.ForeColor
            Else
                e.BackgroundBrush = New Drawing.SolidBrush(BaseApp.Current.BackColor)
            End If
        End If
    End Sub

    Private Sub tvStruttura_Expanded(ByVal sender As Object, ByVal e As Aga.Controls.Tree.TreeViewAdvEventArgs) Handles tvStruttura.Expanded
        ' Paired with BeginUpdate in Expanding, so the children loaded during an expansion are
        ' painted in one pass.
        Me.tvStruttura.EndUpdate()
    End Sub

    Private Sub tvStruttura_Expanding(ByVal sender As Object, ByVal e As Aga.Controls.Tree.TreeViewAdvEventArgs) Handles tvStruttura.Expanding
        Me.tvStruttura.BeginUpdate()
    End Sub

    ''' <summary>
    ''' A double-click reopens the node's window even when the node is already selected and
    ''' SelectionChanged would not fire.
    ''' </summary>
    Private Sub tvStruttura_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As Aga.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tvStruttura.NodeMouseDoubleClick
        If Not e.Node Is Nothing AndAlso _
           Not e.Node.Tag Is Nothing AndAlso _
           TypeOf e.Node.Tag Is BaseNode Then
            Dim nNodo As BaseNode = CType(e.Node.Tag, BaseNode)
            Me.SelectNode(nNodo, e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the columns from the client width minus 10. A width of 410 gives 400: the second
    ''' column gets 120 and the first gets 360, each raised to its minimum width if smaller.
    ''' </summary>
    Private Sub tvStruttura_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvStruttura.Resize
        If Me.tvStruttura.UseColumns Then
            Dim itot As Integer
            Dim iprima As Integer
            Dim isec As Integer

            itot = Me.tvStruttura.ClientRectangle.Width - 10

            'Seconda Colonna e' calcolata sul 30%
            isec = CInt(30 * itot / 100)
            If isec < Me.colSecond.MinColumnWidth Then isec = Me.colSecond.MinColumnWidth
            Me.colSecond.Width = isec

            'Prima Colonna e' calcolata sul 90%
            iprima = CInt(90 * itot / 100)
            If iprima < Me.colFirst.MinColumnWidth Then iprima = Me.colFirst.MinColumnWidth
            Me.colFirst.Width = iprima
        End If
    End Sub

    Private Sub tvStruttura_RowDraw(ByVal sender As Object, ByVal e As Aga.Controls.Tree.TreeViewRowDrawEventArgs) Handles tvStruttura.RowDraw
        Dim rectBack As Rectangle

        If e.Context.DrawSelection = Aga.Controls.Tree.DrawSelectionMode.Active Or e.Context.DrawSelection = Aga.Controls.Tree.DrawSelectionMode.Inactive Then
            ' The band starts at OffsetX and spans the whole client width, so the selection colour
            ' covers the row beyond the last column.
            rectBack = New Drawing.Rectangle(Me.tvStruttura.OffsetX, e.RowRect.Y, Me.tvStruttura.ClientRectangle.Width, e.RowRect.Height)

            If e.Context.DrawSelection = Aga.Controls.Tree.DrawSelectionMode.Active Then
                Using brush = New Drawing.SolidBrush(BaseApp.Current.BackColor)
                    e.Graphics.FillRectangle(brush, rectBack)
                End Using

            Else
                Using brush = New Drawing.SolidBrush(BaseApp.Current.BackColor)
                    e.Graphics.FillRectangle(brush, rectBack)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new selection both opens the matching window and relabels the toolbar for that node.
    ''' </summary>
    Private Sub tvStruttura_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvStruttura.SelectionChanged
        If Not Me.tvStruttura.SelectedNode Is Nothing AndAlso _
        Not Me.tvStruttura.SelectedNode.Tag Is Nothing AndAlso _
        TypeOf Me.tvStruttura.SelectedNode.Tag Is BaseNode Then
            Dim nNode As BaseNode = CType(Me.tvStruttura.SelectedNode.Tag, BaseNode)
            Me.SelectNode(nNode, Me.tvStruttura.SelectedNode)
            Me.SetButtons(nNode)
        End If
    End Sub

    ''' <summary>
    ''' Translates a node into an open request unless the tree's Tag holds "!". Ordered
    ''' technical-file nodes inside an ordered model take their library GUID and title from the
    ''' model root. Read-only or NULL permissions add ADMIN flags set to False. The group name then
    ''' decides between a management list, a document form or a home page. Focus returns to the tree
    ''' in every case.
    ''' </summary>
    Private Sub SelectNode(ByVal nNode As BaseNode, ByVal nNodeAdv As Aga.Controls.Tree.TreeNodeAdv)
        If Me.tvStruttura.Tag <> "!" Then
            Dim boAdd As Boolean = True
            Dim sTipo As String = nNode.GroupName
            Dim gGUID As Guid = nNode.GUID
            Dim gLibrary As Guid = Guid.Empty
            Dim sTitolo As String = String.Empty
            Dim dicPara As New Generic.Dictionary(Of String, Object)(5)

            If Not nNodeAdv Is Nothing Then dicPara.Add("NODE", nNodeAdv)

            If TypeOf nNode Is NodeOrderedFT AndAlso TypeOf nNode.Model Is BaseOrderedTreeModel Then
                Dim ntm As BaseOrderedTreeModel = CType(nNode.Model, BaseOrderedTreeModel)
                gLibrary = ntm.Root.GUID
                sTitolo = ntm.Root.Text
            End If

            If nNode.UserAllowedOperation = BaseNode.UserAllowedOperationEnum.ReadOnly Or _
                nNode.UserAllowedOperation = BaseNode.UserAllowedOperationEnum.NULL Then
                boAdd = False
                dicPara.Add("ADMIN.CLO", False)
                dicPara.Add("ADMIN.DEL", False)
                dicPara.Add("ADMIN.NEW", False)
                dicPara.Add("ADMIN.MOV", False)
            End If

            Select Case sTipo
                ' Opens the list of this company's projects, with the company GUID as GUIDP.
                Case "Azienda"
                    dicPara.Add("GUIDP", gGUID)

                    dicPara.Add("TitleWin", String.Format(BaseApp.GetString("Gestione progetti di {0}"), nNode.Text))
                    dicPara.Add("TitleBig", String.Format(BaseApp.GetString("Tutti i progetti dell'azienda {0}"), nNode.Text))

                    dicPara.Add("ICON32", Me.LargeImageList.Images("PrZZZ"))
                    dicPara.Add("IMAGELIST.NAME", "StatoProgetto")
                    dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                    dicPara.Add("ORDER", " CI ASC ")

                    Me.OnOpenMAN("Azienda", "Progetto", dicPara)
                Case "Progetto"
                    dicPara.Add("GUIDP", gGUID)
                    dicPara.Add("TitleWin", String.Format(BaseApp.GetString("Gestione macchine in {0}"), nNode.Text))
                    dicPara.Add("TitleBig", String.Format(BaseApp.GetString("Tutte le macchine del progetto {0}"), nNode.Text))

                    dicPara.Add("ICON32", Me.LargeImageList.Images("Ma0ZZZ"))
                    dicPara.Add("IMAGELIST.NAME", "StatoMacchina")
                    dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                    dicPara.Add("ORDER", " CI ASC ")

                    Me.OnOpenMAN("Progetto", "Macchina", dicPara)
                Case "Macchina"
                    RaiseEvent eOpenHome(gGUID.ToString, 0)
                Case "ListaComponenti"
                    Dim nNodeLst As NodeComponenti = CType(nNode, NodeComponenti)
                    ' The filter keeps the rows whose parent machine is this node's GUID and that
                    ' are not lines. GUIDP is the project, and the titles use the line's text.
                    Dim sCond As String = " GUIDP_Macchina = '" & gGUID.ToString & "' AND flLinea = false "

                    dicPara.Add("GUIDP", nNodeLst.Progetto.GUID)

                    dicPara.Add("TitleWin", String.Format(BaseApp.GetString("Gestione componenti linea {0}"), nNodeLst.Parent.Text))
                    dicPara.Add("TitleBig", String.Format(BaseApp.GetString("Tutti i componenti della linea {0}"), nNodeLst.Parent.Text))

                    dicPara.Add("ICON32", Me.LargeImageList.Images("Ma2ZZZ"))
                    dicPara.Add("IMAGELIST.NAME", "StatoMacchina")
                    dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                    dicPara.Add("ORDER", " CI ASC ")

                    Me.OnOpenMAN("Progetto", "Macchina", sCond, dicPara)
                ' Each document type maps to its document form, and the record GUID is the node's
                ' own.
                Case "AS1", "AS2", "AX1", "AX2", "CKL" 'S10, S50, S60
                    Me.OnOpenDOC("DOCFTAS", gGUID, dicPara)
                Case "DC1", "DC2" 'S20
                    Me.OnOpenDOC("DOCFTDC", gGUID, dicPara)
                Case "DF1", "DF2", "DI2"
                    Me.OnOpenDOC("DOCFTDF", gGUID, dicPara)
                Case "MC1", "MC2" 'S40
                    Me.OnOpenDOC("DOCFTMC", gGUID, dicPara)
                ' Relation nodes open the library's home page, but only when a library GUID was
                ' found above.
                Case "N01", "N02" 'vari tipi di relazioni: N1, N2
                    If gLibrary <> Guid.Empty Then
                        RaiseEvent eOpenHome(gLibrary.ToString, 1)
                    End If
                ' Section nodes open the technical-file list of the library, filtered by type.
                ' S40, for example, yields the filter ( Stato <> 'HID' ) AND ( ( Tipo = 'MC1' ) OR
                ' ( Tipo = 'MC2' ) ). S30 matches no inner case, so its filter stays empty and no
                ' Tipo is added.
                Case "S10", "S20", "S30", "S40", "S50", "S60"
                    If gLibrary <> Guid.Empty Then
                        Dim gDir As Guid = BaseApp.Current.GlobalGUID("Direttiva")
                        Dim sCond As String = String.Empty
                        Dim sTitFT As String = String.Format("{0} ({1})", nNode.Text, sTitolo)

                        Select Case sTipo
                            Case "S10"
                                sCond = " ( Tipo = 'AS1' ) OR ( Tipo = 'AS2' ) "
                                If gDir = BaseApp.Current.GlobalGUID("98/37/CE") Then
                                    dicPara.Add("Tipo", "AS1")
                                    dicPara.Add("ICON32", Me.LargeImageList.Images("FTAS1ZZZ"))
                                Else
                                    dicPara.Add("Tipo", "AS2")
                                    dicPara.Add("ICON32", Me.LargeImageList.Images("FTAS2ZZZ"))
                                End If
                            Case "S20"
                                sCond = " ( Tipo = 'DC1' ) OR ( Tipo = 'DC2' ) OR  ( Tipo = 'DF1' ) OR ( Tipo = 'DF2' ) OR  ( Tipo = 'DI2' ) "
                                dicPara.Add("ICON32", Me.LargeImageList.Images("FTDC2ZZZ"))
                                If gDir = BaseApp.Current.GlobalGUID("98/37/CE") Then
                                    dicPara.Add("Tipo", "DC1")
                                Else
                                    dicPara.Add("Tipo", "DC2")
                                End If
                            Case "S40"
                                sCond = " ( Tipo = 'MC1' ) OR ( Tipo = 'MC2' ) "
                                dicPara.Add("ICON32", Me.LargeImageList.Images("FTMC2ZZZ"))
                                If gDir = BaseApp.Current.GlobalGUID("98/37/CE") Then
                                    dicPara.Add("Tipo", "MC1")
                                Else
                                    dicPara.Add("Tipo", "MC2")
                                End If
                            Case "S50"
                                sCond = " ( Tipo = 'AX1' ) OR ( Tipo = 'AX2' ) "
                                dicPara.Add("ICON32", Me.LargeImageList.Images("FTAX2ZZZ0"))
                                If gDir = BaseApp.Current.GlobalGUID("98/37/CE") Then
                                    dicPara.Add("Tipo", "AX1")
                                Else
                                    dicPara.Add("Tipo", "AX2")
                                End If
                            Case "S60"
                                sCond = " ( Tipo = 'CKL' ) "
                                dicPara.Add("ICON32", Me.LargeImageList.Images("FTCK2ZZZ0"))
                                dicPara.Add("Tipo", "CKL")
                        End Select

                        ' Hidden rows are excluded only when a type condition exists, and the type
                        ' condition is wrapped in brackets so that its ORs do not bind to the
                        ' Stato test.
                        If Not String.IsNullOrEmpty(sCond) Then sCond = " ( Stato <> 'HID' ) AND ( " & sCond & " ) "

                        dicPara.Add("GUIDP", gLibrary)

                        dicPara.Add("TitleWin", sTitFT)
                        dicPara.Add("TitleBig", sTitFT)

                        dicPara.Add("IMAGELIST.NAME", "StatoFascicoloTecnico")
                        dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                        dicPara.Add("ORDER", " NodoSX ASC, CI ASC ")

                        Me.OnOpenMAN("Macchina", "FascicoloTecnico", sCond, dicPara)
                    End If
                Case Else
                    ' Any other node inside a library opens the library's technical-file document
                    ' with GUIDSEL pointing at this node.
                    If gLibrary <> Guid.Empty Then
                        dicPara.Add("GUIDSEL", gGUID)
                        Me.OnOpenDOC("FascicoloTecnico", gLibrary, dicPara)
                    End If
            End Select
        End If

        ' Runs even when events were suppressed, so keyboard focus stays on the tree after a
        ' programmatic selection.
        Me.tvStruttura.Focus()
    End Sub

    ''' <summary>
    ''' Relabels the "new" and "manage" buttons for the node's group. buNew is enabled only when the
    ''' node allows WriteClose. Any exception, such as a missing icon key, is swallowed and leaves
    ''' the buttons as they were.
    ''' </summary>
    Private Sub SetButtons(ByVal nNode As BaseNode)
        Try
            If nNode Is Nothing Then Return
            Dim sTipo As String = nNode.GroupName
            Dim sNome As String = nNode.Text
            Dim gDir As Guid

            Me.buNew.Enabled = (nNode.UserAllowedOperation = BaseNode.UserAllowedOperationEnum.WriteClose)

            Select Case sTipo
                Case "frmManAzienda"
                    Me.buNew.Text = BaseApp.GetString("Nuova azienda")
                    Me.buManage.Text = BaseApp.GetString("Gestione aziende")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova azienda nel database")
                    Me.buManage.ToolTipText = BaseApp.GetString("Gestione di tutte le aziende sul database")
                    Me.buManage.Image = Me.SmallImageList.Images("AzZZZ")
                Case "Azienda"
                    Me.buNew.Text = BaseApp.GetString("Nuovo progetto")
                    Me.buManage.Text = BaseApp.GetString("Gestione progetti")
                    Me.buNew.ToolTipText = String.Format(BaseApp.GetString("Inserisce un nuovo progetto nell'azienda '{0}'"), sNome)
                    Me.buManage.ToolTipText = String.Format(BaseApp.GetString("Gestione dei progetti dell'azienda '{0}'"), sNome)
                    Me.buManage.Image = Me.SmallImageList.Images("PrZZZ")
                Case "Progetto"
                    Me.buNew.Text = BaseApp.GetString("Nuova macchina")
                    Me.buManage.Text = BaseApp.GetString("Gestione macchine")
                    Me.buNew.ToolTipText = String.Format(BaseApp.GetString("Inserisce una nuova macchina nel progetto '{0}'"), sNome)
                    Me.buManage.ToolTipText = String.Format(BaseApp.GetString("Gestione delle macchine del progetto '{0}'"), sNome)
                    Me.buManage.Image = Me.SmallImageList.Images("Ma0ZZZ")
                Case "Macchina"
                    Me.buNew.Text = BaseApp.GetString("Nuova azienda")
                    Me.buManage.Text = BaseApp.GetString("Home")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova azienda nel database")
                    Me.buManage.ToolTipText = String.Format(BaseApp.GetString("Apre la home della macchina '{0}'"), sNome)
                    Me.buManage.Image = My.Resources.Resources.tbrHomes16
                Case "ListaComponenti"
                    Me.buNew.Text = BaseApp.GetString("Nuovo componente")
                    Me.buManage.Text = BaseApp.GetString("Gestione componenti")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova macchina componente nel progetto di linea")
                    Me.buManage.ToolTipText = BaseApp.GetString("Gestione componenti della linea")
                    Me.buManage.Image = Me.SmallImageList.Images("Ma2ZZZ")
                Case "S10"
                    Me.buNew.Text = BaseApp.GetString("Nuova valutazione")
                    Me.buManage.Text = BaseApp.GetString("Gestione valutazioni")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova valutazione del rischio per la direttiva vigente")
                    Me.buManage.ToolTipText = BaseApp.GetString("Gestione valutazioni del rischio del Fascicolo Tecnico selezionato")

                    ' Same direttiva comparison as in Nuovo, used here only to choose the icon
                    ' variant.
                    gDir = BaseApp.Current.GlobalGUID("Direttiva")

                    If gDir = BaseApp.Current.GlobalGUID("98/37/CE") Then
                        Me.buManage.Image = Me.SmallImageList.Images("FTAS1ZZZ")
                    Else
                        Me.buManage.Image = Me.SmallImageList.Images("FTAS2ZZZ")
                    End If
                Case "S20"
                    Me.buNew.Text = BaseApp.GetString("Nuova dichiarazione")
                    Me.buManage.Text = BaseApp.GetString("Gestione dichiarazioni")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova dichiarazione")
                    Me.buManage.ToolTipText = BaseApp.GetString("Gestione dichiarazioni del Fascicolo Tecnico selezionato")
                    Me.buManage.Image = Me.SmallImageList.Images("FTDC2ZZZ")
                Case "S40"
                    Me.buNew.Text = BaseApp.GetString("Nuova targa")
                    Me.buManage.Text = BaseApp.GetString("Gestione targhe")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una targa di Marcatura CE")
                    Me.buManage.ToolTipText = BaseApp.GetString("Gestione targhe di Marcatura CE del Fascicolo Tecnico selezionato")
                    Me.buManage.Image = Me.SmallImageList.Images("FTMC2ZZZ")
                Case "S50"
                    Me.buNew.Text = BaseApp.GetString("Nuova valutazione")
                    Me.buManage.Text = BaseApp.GetString("Gestione valutazioni")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova valutazione del rischio per una norma personalizzata")
                    Me.buManage.ToolTipText = BaseApp.GetString("Gestione valutazioni del rischio personalizzate del Fascicolo Tecnico selezionato")
                    Me.buManage.Image = Me.SmallImageList.Images("FTAX2ZZZ0")
                Case "S60"
                    Me.buNew.Text = BaseApp.GetString("Nuova check list")
                    Me.buManage.Text = BaseApp.GetString("Gestione check list")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova valutazione per una check list personalizzata")
                    Me.buManage.ToolTipText = BaseApp.GetString("Gestione check list personalizzate del Fascicolo Tecnico selezionato")
                    Me.buManage.Image = Me.SmallImageList.Images("FTCK2ZZZ0")
                Case Else
                    'S70 su cui clicco...
                    Me.buNew.Text = BaseApp.GetString("Nuova azienda")
                    Me.buManage.Text = BaseApp.GetString("Apri")
                    Me.buNew.ToolTipText = BaseApp.GetString("Inserisce una nuova azienda nel database")
                    Me.buManage.ToolTipText = BaseApp.GetString("Apre l'elemento selezionato")
                    Me.buManage.Image = My.Resources.Resources.tbrManages16
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub colText_DrawText(ByVal sender As Object, ByVal e As Aga.Controls.Tree.NodeControls.DrawEventArgs) Handles colText.DrawText
        If Not e.Node Is Nothing AndAlso _
            Not e.Node.Tag Is Nothing AndAlso _
            TypeOf e.Node.Tag Is BaseNode Then
            Dim nNode As BaseNode = CType(e.Node.Tag, BaseNode)
            ' Read-only nodes are drawn grey; the other nodes keep the default text colour.
            If nNode.UserAllowedOperation = BaseNode.UserAllowedOperationEnum.ReadOnly Then
                e.TextColor = Color.FromArgb(160, 160, 160)
            End If
        End If
    End Sub


    Private Sub colMoreData_DrawText(ByVal sender As Object, ByVal e As Aga.Controls.Tree.NodeControls.DrawEventArgs) Handles colMoreData.DrawText
        ' The secondary column is always grey, whatever the node's permissions.
        e.TextColor = Color.FromArgb(160, 160, 160)
    End Sub


#Region "Pulsanti di selezione e gestione"

    Private Sub mnuNewMacchina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewMacchina.Click
        ' The menu entries create their object without a GUIDP, unlike the selection-driven Nuovo.
        Me.Nuovo("Macchina")
    End Sub

    Private Sub mnuNewProgetto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewProgetto.Click
        Me.Nuovo("Progetto")
    End Sub

    Private Sub mnuNewAzienda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewAzienda.Click
        Me.Nuovo("Azienda")
    End Sub


    Private Sub buNew_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles buNew.ButtonClick
        ' The split button's main part creates whatever fits the current selection.
        Me.Nuovo()
    End Sub

    Private Sub buManage_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buManage.ButtonClick
        ' Performs the same actions as a selection change, so the current node's window can be
        ' reopened from the toolbar.
        If Not Me.tvStruttura.SelectedNode Is Nothing AndAlso _
            Not Me.tvStruttura.SelectedNode.Tag Is Nothing AndAlso _
            TypeOf Me.tvStruttura.SelectedNode.Tag Is BaseNode Then
            Dim nNode As BaseNode = CType(Me.tvStruttura.SelectedNode.Tag, BaseNode)
            Me.SelectNode(nNode, Me.tvStruttura.SelectedNode)
            Me.SetButtons(nNode)
        End If
    End Sub

    ''' <summary>
    ''' The global management lists carry no GUIDP entry, unlike the node-driven calls in
    ''' SelectNode, and reuse the same icon and image-list keys.
    ''' </summary>
    Private Sub mnuManageMacchina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuManageMacchina.Click
        Dim dicPara As New Generic.Dictionary(Of String, Object)

        dicPara.Add("TitleWin", BaseApp.GetString("Gestione macchine"))
        dicPara.Add("TitleBig", BaseApp.GetString("Tutte le macchine"))
        dicPara.Add("ORDER", " CI ASC ")

        dicPara.Add("ICON32", Me.LargeImageList.Images("Ma0ZZZ"))
        dicPara.Add("IMAGELIST.NAME", "StatoMacchina")
        dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")

        Me.OnOpenMAN("Progetto", "Macchina", dicPara)
    End Sub

    Private Sub mnuManageProgetto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuManageProgetto.Click
        Dim dicPara As New Generic.Dictionary(Of String, Object)

        dicPara.Add("TitleWin", BaseApp.GetString("Gestione progetti"))
        dicPara.Add("TitleBig", BaseApp.GetString("Tutti i progetti"))
        dicPara.Add("ORDER", " CI ASC ")

        dicPara.Add("ICON32", Me.LargeImageList.Images("PrZZZ"))
        dicPara.Add("IMAGELIST.NAME", "StatoProgetto")
        dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")

        Me.OnOpenMAN("Azienda", "Progetto", dicPara)
    End Sub

    Private Sub mnuManageAzienda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuManageAzienda.Click
        Dim dicPara As New Generic.Dictionary(Of String, Object)

        dicPara.Add("TitleWin", BaseApp.GetString("Gestione aziende"))
        dicPara.Add("TitleBig", BaseApp.GetString("Tutte le aziende"))
        dicPara.Add("ORDER", " RagioneSociale ASC ")

        dicPara.Add("ICON32", Me.LargeImageList.Images("AzZZZ"))
        dicPara.Add("IMAGELIST.NAME", "StatoAzienda")
        dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")

        ' Companies have no parent kind, so this call uses the two-argument overload, and the list
        ' is ordered by RagioneSociale instead of CI.
        Me.OnOpenMAN("Azienda", dicPara)
    End Sub
#End Region
#End Region

End Class
