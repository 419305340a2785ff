' Docked panel that shows norms (the "Norma" data object) as a tree grouped by type, and asks an
' outside window manager to open document, list or new-record forms for them. ReloadTree fills a
' shared dataset through the data object factory and merges the rows into the existing nodes, so
' nodes are updated or removed rather than rebuilt. Tree selection, the New and Manage buttons and
' the IWinManagerHelper members all lead to the OnOpen* helpers, which raise eOpenForm with an
' argument object for the handler to act on. The tree's Tag set to "!" is a shared flag: while it
' is set, selection events are ignored.
Imports Jallavik.Framework
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Icons
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Macchine.Core
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Macchine.Datasets
Imports Jallavik.DataObjects.Library

Public Class frmNormativa
    Implements IWinManagerHelper

    ''' <summary>
    ''' Dataset reused by every ReloadTree call; each call fills the Norma table of this same
    ''' instance before reading it.
    ''' </summary>
    Private ds As New cemfuDataSet
    Private factory As New DataObjectFactory("cemfu", Application.StartupPath)
    ''' <summary>
    ''' Image index of the type folder icon, or -1 when the icon key is not found or the lookup
    ''' throws.
    ''' </summary>
    Private iFolderIcon As Integer = -1

    ''' <summary>
    ''' Both the tree and the folder icon use the small 16-pixel library, so iFolderIcon and the
    ''' per-row indexes from GetIconIndexFromLibraryForRow point into the same list.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' The tab caption is copied from the form title, and HideOnClose is set so that closing
        ' the panel hides it.
        Me.TabText = Me.Text
        Me.HideOnClose = True
        Me.tvNormativa.ImageList = absIconManager.Current.Library(enIconSize.Small16)

        Try
            iFolderIcon = absIconManager.Current.Library(enIconSize.Small16).Images.IndexOfKey("CapOPE")
        Catch ex As Exception
            iFolderIcon = -1
        End Try

    End Sub


#Region " Delegati per gestione eventi "

    ''' <summary>
    ''' Core DOC overload; the other three overloads fill in Guid.Empty or Nothing for the missing
    ''' arguments. Nothing is raised when no handler is stored under "eOpenForm", so the call does
    ''' nothing silently when no manager is attached.
    ''' </summary>
    Protected Overridable Overloads Sub OnOpenDOC(ByVal sObject As String, ByVal gGUID As Guid, ByVal dicPara As Dictionary(Of String, Object))
        If Not Me.Events("eOpenForm") Is Nothing Then
            'CHIEDO AL GESTORE DI APRIRE IL FORM
            Dim args As New OpenDocFormEventArgs(sObject, gGUID)
            If Not dicPara Is Nothing Then
                args.Parameters = dicPara
            End If
            RaiseEvent eOpenForm(Me, args)
        End If
    End Sub

    Protected Overridable Overloads Sub OnOpenDOC(ByVal sObject As String)
        OnOpenDOC(sObject, Guid.Empty, Nothing)
    End Sub

    Protected Overridable Overloads Sub OnOpenDOC(ByVal sObject As String, ByVal gGUID As Guid)
        OnOpenDOC(sObject, gGUID, Nothing)
    End Sub

    Protected Overridable Overloads Sub OnOpenDOC(ByVal sObject As String, ByVal dicPara As Dictionary(Of String, Object))
        OnOpenDOC(sObject, Guid.Empty, dicPara)
    End Sub


    ''' <summary>
    ''' Core PRO overload: it returns the FormResult that the handler writes into the argument
    ''' object, or DialogResult.None when no handler is attached. Callers use an OK result to decide
    ''' whether to reload the tree.
    ''' </summary>
    Protected Overridable Overloads Function OnOpenPRO(ByVal sObject As String, ByVal gGUID As Guid, ByVal dicPara As Dictionary(Of String, Object)) As System.Windows.Forms.DialogResult
        If Not Me.Events("eOpenForm") Is Nothing Then
            'CHIEDO AL GESTORE DI APRIRE IL FORM
            Dim args As New OpenProFormEventArgs(sObject, gGUID)
            If Not dicPara Is Nothing Then
                args.Parameters = dicPara
            End If
            RaiseEvent eOpenForm(Me, args)
            Return args.FormResult
        End If
        Return DialogResult.None
    End Function

    Protected Overridable Overloads Function OnOpenPRO(ByVal sObject As String) As System.Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, Guid.Empty, Nothing)
    End Function

    Protected Overridable Overloads Function OnOpenPRO(ByVal sObject As String, ByVal dicPara As Dictionary(Of String, Object)) As System.Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, Guid.Empty, dicPara)
    End Function

    Protected Overridable Overloads Function OnOpenPRO(ByVal sObject As String, ByVal gGUID As Guid) As System.Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, gGUID, Nothing)
    End Function


    ''' <summary>
    ''' Core MAN overload: object name, parent object and filter text go into the argument object.
    ''' The shorter overloads pass String.Empty for the parent and the filter.
    ''' </summary>
    Protected Overridable Overloads Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String, ByVal sFilter As String, ByVal dicPara As Dictionary(Of String, Object))
        If Not Me.Events("eOpenForm") Is Nothing Then
            'CHIEDO AL GESTORE DI APRIRE IL FORM
            Dim args As New OpenManFormEventArgs(sObject, sObjectParent, sFilter)
            If Not dicPara Is Nothing Then
                args.Parameters = dicPara
            End If
            RaiseEvent eOpenForm(Me, args)
        End If
    End Sub

    Protected Overridable Overloads Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String, ByVal dicPara As Dictionary(Of String, Object))
        OnOpenMAN(sObject, sObjectParent, String.Empty, dicPara)
    End Sub

    Protected Overridable Overloads Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String)
        OnOpenMAN(sObject, sObjectParent, String.Empty, Nothing)
    End Sub

    Protected Overridable Overloads Sub OnOpenMAN(ByVal sObject As String, ByVal dicPara As Dictionary(Of String, Object))
        OnOpenMAN(sObject, String.Empty, String.Empty, dicPara)
    End Sub

    ''' <summary>
    ''' Handlers are kept in the component's Events list under the key "eOpenForm" instead of a
    ''' field. The OnOpen* helpers read that same key to check for subscribers, so the key string
    ''' must match in all of these places.
    ''' </summary>
    Public Custom Event eOpenForm As OpenFormEventHandler(Of OpenFormEventArgs) Implements IWinManagerHelper.eOpenForm
        AddHandler(ByVal value As OpenFormEventHandler(Of OpenFormEventArgs))
            Dim handler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If handler Is Nothing Then
                Me.Events.AddHandler("eOpenForm", value)
            Else
                ' A second subscriber is combined into the stored delegate, so every attached
                ' handler runs on each raise, in the order they were added.
                Me.Events("eOpenForm") = CType(System.Delegate.Combine(handler, value), OpenFormEventHandler(Of OpenFormEventArgs))
            End If
        End AddHandler

        RemoveHandler(ByVal value As OpenFormEventHandler(Of OpenFormEventArgs))
            Dim handler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If handler Is Nothing Then
                Me.Events.RemoveHandler("eOpenForm", value)
            Else
                Me.Events("eOpenForm") = CType(System.Delegate.Remove(handler, value), OpenFormEventHandler(Of OpenFormEventArgs))
            End If
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As OpenFormEventArgs)
            ' The stored delegate is read at raise time, so handlers added or removed after the
            ' form was built are respected.
            Dim handler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If handler IsNot Nothing Then
                handler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

#End Region

#Region " Gestione import comandi editor "

    ''' <summary>
    ''' Each item of the dock context menu sets DockState directly; frmNormativa_DockStateChanged
    ''' then updates the check marks.
    ''' </summary>
    Private Sub FloatingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFloating.Click
        Me.DockState = DockState.Float
    End Sub

    Private Sub DockableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDockable.Click
        ' "Dockable" returns the panel to its ShowHint position instead of a fixed side.
        Me.DockState = Me.ShowHint
    End Sub

    Private Sub HideToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHide.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Auto-hide only applies to the four docked sides; from Float, Document or any auto-hide
    ''' state, the state stays as it is.
    ''' </summary>
    Private Sub AutoHideToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoHide.Click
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

    Private Sub TabbedDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabbedDocument.Click
        Me.DockState = DockState.Document
    End Sub

#End Region

#Region " Gestione normativa "

    Private Sub frmNormativa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.ReloadTree()
        ' The selection is cleared after the first load so that no node looks active before the
        ' user picks one.
        Me.tvNormativa.SelectedNode = Nothing
    End Sub

    Private Sub frmNormativa_DockStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DockStateChanged
        ' All check marks are cleared first, so exactly one item (or none, for states not listed)
        ' is checked after each change.
        For Each mnu As ToolStripMenuItem In Me.ContextMenuDock.Items
            mnu.Checked = False
        Next
        Select Case Me.DockState
            Case DockState.Document
                mnuTabbedDocument.Checked = True
            Case DockState.Float
                mnuFloating.Checked = True
            Case DockState.DockLeftAutoHide, DockState.DockRightAutoHide, _
                 DockState.DockTopAutoHide, DockState.DockBottomAutoHide
                mnuAutoHide.Checked = True
            Case DockState.DockLeft, DockState.DockRight, _
                 DockState.DockTop, DockState.DockBottom
                mnuDockable.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Handles both the main New button and the type items built by priCreateDropDownMenu, because
    ''' those items are wired to this method. The item's Tag holds the type code, which is passed as
    ''' the "TIPO" parameter.
    ''' </summary>
    Private Sub buNew_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles buNew.ButtonClick
        Dim dicPara As Dictionary(Of String, Object)
        Dim dRes As DialogResult = Windows.Forms.DialogResult.None
        If TypeOf sender Is ToolStripItem Then
            Dim oTool As ToolStripItem = CType(sender, ToolStripItem)
            'CONTROLLO SODDISFATTE TUTTE LE MASCHERE PRECEDENTI
            Dim sTipo As String = String.Empty
            ' A Tag that is Nothing or only blanks counts as no type, and the form opens without
            ' parameters.
            If Not oTool.Tag Is Nothing AndAlso Not String.IsNullOrEmpty(oTool.Tag.ToString.Trim) Then
                sTipo = oTool.Tag.ToString.Trim
            End If
            If Not String.IsNullOrEmpty(sTipo) Then
                dicPara = New Dictionary(Of String, Object)(1)
                dicPara.Add("TIPO", sTipo)
                dRes = Me.OnOpenPRO("Norma", dicPara)
            Else
                dRes = Me.OnOpenPRO("Norma")
            End If
            ' The tree is reloaded only when the creation form reports OK, so a cancelled form
            ' leaves the tree unchanged.
            If dRes = DialogResult.OK Then Me.ReloadTree()

        End If
    End Sub

    Private Sub buNew_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles buNew.DropDownOpening
        ' The type menu is built once, the first time the drop-down opens, and is never rebuilt
        ' afterwards.
        If Not Me.buNew.HasDropDownItems Then Me.priCreateDropDownMenu()
    End Sub

    ''' <summary>
    ''' Opens the list manager for every norm type except "CKL". It uses the same filter and
    ''' ordering as ReloadTree, so the list matches the tree.
    ''' </summary>
    Private Sub buManage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buManage.Click
        Dim sTitle As String
        Dim sIcoKey As String
        Dim dicPara As New Dictionary(Of String, Object)

        sTitle = BaseApp.GetString("Gestione norme")
        sIcoKey = "NorTEZZZZ"
        dicPara.Add("TitleWin", sTitle)
        dicPara.Add("TitleBig", BaseApp.GetString("Tutte le norme"))
        'ASSEGNO ICONA CERCANDOLA IN LIBRERIA GRANDE
        dicPara.Add("ICON32", absIconManager.Current.Library(enIconSize.Large32).Images.Item(sIcoKey))
        dicPara.Add("IMAGELIST.NAME", "NormaTipo")
        dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")
        ' The dictionary keys are read by the handler of eOpenForm; the ORDER text is an ORDER BY
        ' clause that is passed through unchanged.
        dicPara.Add("ORDER", " Tipo ASC, CI ASC ")

        Me.OnOpenMAN("Norma", String.Empty, " Tipo <> 'CKL' ", dicPara)
    End Sub

    Private Sub tvNormativa_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvNormativa.AfterSelect
        ' Selection changes made by code while the tree's Tag is "!" (during ReloadTree, or
        ' EnsureVisibleInTree with boEventi set) are ignored here.
        If Me.tvNormativa.Tag <> "!" AndAlso Not Me.tvNormativa.SelectedNode Is Nothing Then
            Dim s As String = Me.tvNormativa.SelectedNode.Name
            ' Node names tell the two kinds of node apart. Type folders are named with the type
            ' code, while documents are named with a GUID string of 36 characters. A name of 3
            ' characters or fewer therefore opens a filtered list: for code "ABC" the filter is "
            ' Tipo = 'ABC' " and the icon key is "NorABCZZZ".
            If s.Length <= 3 Then
                'ELENCO
                Dim dicPara As New Dictionary(Of String, Object)
                ' The type code is placed into the filter text as it stands, inside single quotes.
                Dim sFilter As String = " Tipo = '" & s & "' "
                dicPara.Add("TitleWin", String.Format(BaseApp.GetString("Gestione {0}"), _
                                                       Me.tvNormativa.SelectedNode.Text))
                dicPara.Add("TitleBig", Me.tvNormativa.SelectedNode.Text)
                'ASSEGNO ICONA CERCANDOLA IN LIBRERIA GRANDE
                dicPara.Add("ICON32", absIconManager.Current.Library(enIconSize.Large32).Images.Item("Nor" & s & "ZZZ"))
                dicPara.Add("IMAGELIST.NAME", "NormaTipo")
                dicPara.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                dicPara.Add("ORDER", " Tipo ASC, CI ASC ")
                Me.OnOpenMAN("Norma", String.Empty, sFilter, dicPara)

            Else
                'SCHEDA
                Me.OnOpenDOC("Norma", New Guid(s))
            End If
        End If
    End Sub

#End Region


#Region " Gestione IWinManagerHelper "

    ''' <summary>
    ''' The body is empty, so this overload returns False, the default of a Boolean function, for
    ''' any input.
    ''' </summary>
    Public Function EnsureVisibleInTree(ByVal nObject As Object) As Boolean Implements IWinManagerHelper.EnsureVisibleInTree
        'NOT IMPLEMENTED
    End Function

    ''' <summary>
    ''' Looks for the node named after the GUID, first at root level and then one level down inside
    ''' type folders. Only the object name "Norma" is searched; any other name returns False.
    ''' </summary>
    Public Function EnsureVisibleInTree(ByVal sOggetto As String, ByVal gGUID As System.Guid, ByVal boEventi As Boolean, ByVal boEspandi As Boolean) As Boolean Implements IWinManagerHelper.EnsureVisibleInTree

        Dim itemFound As Boolean = False
        Dim trnFound As TreeNode = Nothing
        If sOggetto = "Norma" Then
            For Each trn0 As TreeNode In Me.tvNormativa.Nodes
                ' Guid.ToString gives the same format that ReloadTree uses for node names, so the
                ' string comparison matches nodes built from row.GUID.
                If trn0.Name = gGUID.ToString Then
                    'NODI PRIMO LIVELLO
                    trnFound = trn0
                    Exit For
                ElseIf trn0.Nodes.Count > 0 Then
                    'NODI SECONDO LIVELLO
                    For Each trn1 As TreeNode In trn0.Nodes
                        If trn1.Name = gGUID.ToString Then
                            trnFound = trn1
                            Exit For
                        End If
                    Next
                End If
            Next
        End If

        If Not trnFound Is Nothing Then
            ' When boEventi is True, the tree's Tag is set to "!" so that the selection below does
            ' not open a form through tvNormativa_AfterSelect.
            If boEventi Then Me.tvNormativa.Tag = "!"
            Me.tvNormativa.SelectedNode = trnFound
            trnFound.EnsureVisible()
            itemFound = True
        End If

        ' The flag is cleared in every case, including when no node was found.
        Me.tvNormativa.Tag = String.Empty

        Return itemFound

    End Function


    ''' <summary>
    ''' Reloads for "Norma", the wildcard "*", or an empty or Nothing name; gGUID is not used. The
    ''' return value says whether this panel handled the request.
    ''' </summary>
    Public Function ReloadTree(ByVal sOggetto As String, ByVal gGUID As System.Guid) As Boolean Implements IWinManagerHelper.ReloadTree
        If sOggetto = "Norma" Or sOggetto = "*" Or String.IsNullOrEmpty(sOggetto) Then
            Me.ReloadTree()
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Rebuilds the tree without clearing it: every existing node is marked "!" as stale, the data
    ''' is read again, each row clears the mark on its node or creates a new node, and the nodes
    ''' still marked are removed at the end. Expanded folders and existing nodes survive a reload in
    ''' this way.
    ''' </summary>
    Public Sub ReloadTree()
        Dim dtb As cemfuDataSet.NormaDataTable
        Dim row As cemfuDataSet.NormaRow
        Dim items() As cemfuDataSet.NormaRow
        Dim trn As TreeNode
        Dim sTipo As String
        Dim sKey As String
        Dim index As Integer
        Dim trnType As TreeNode
        Dim trnCls As TreeNode
        Dim oNorma As IDataObject(Of DataSet)
        Dim cmd As DataObjectCommand
        Dim rwTipo As DataRow
        Dim sTextType As String
        Dim item As TreeNode
        Dim itemChild As TreeNode


        'SE LA MASCHERA NON è VISIBILE, ESCO
        If Me Is Nothing OrElse Not Me.Visible Then Exit Sub

        ' The "!" flag stops tvNormativa_AfterSelect from opening forms when nodes are changed or
        ' removed during the rebuild.
        Me.tvNormativa.Tag = "!"
        Me.tvNormativa.SuspendLayout()

        'INVALIDO TAG
        For Each trnCls In Me.tvNormativa.Nodes
            trnCls.Tag = "!"
            If trnCls.Nodes.Count > 0 Then
                For Each trn In trnCls.Nodes
                    trn.Tag = "!"
                Next
            End If
        Next
        'CREO GLI OGGETTI
        oNorma = Me.factory.Create("Norma")
        ' The command name "GetNormativa" is passed to the Norma data object, which fills the
        ' Norma table of the shared dataset.
        cmd = New DataObjectCommand("GetNormativa", Nothing, "Norma")
        'VADO A RECUPERARE I CAPITOLI
        oNorma.Fill(Me.ds, cmd)
        'ESTRAGGO I CAPITOLI
        dtb = Me.ds.Norma
        'SELEZIONO I CAPITOLI
        items = dtb.Select(" Tipo <> 'CKL' ", " Tipo ASC, CI ASC ")
        For Each row In items
            trnType = Nothing
            trn = Nothing
            sKey = row.GUID.ToString()
            sTipo = String.Empty
            index = -1
            ' A row with no type has no folder and is placed at root level.
            If Not row.IsTipoNull Then
                sTipo = row.Tipo
                'ASSEGNO ICONA CERCANDOLA IN LIBRERIA GRANDE
                index = absIconManager.Current.GetIconIndexFromLibraryForRow(row)
                ' Rows flagged SYS never get a folder, even when they have a type; they are placed
                ' at the top of the root level further down.
                If Not row.IsSYSNull AndAlso row.SYS Then
                    'NO FOLDER
                    trnType = Nothing
                ElseIf Not Me.tvNormativa.Nodes.ContainsKey(sTipo) Then
                    'CREO NODO DI TIPO SE NON PRESENTE
                    'cerco la descrizione breve del tipo
                    rwTipo = BaseApp.Current.LocaleDataSet.Tables("NormaTipo").Rows.Find(sTipo)
                    ' When the type code is missing from the local NormaTipo table, the folder
                    ' still gets created with a placeholder caption.
                    If rwTipo Is Nothing Then
                        sTextType = "(tipo sconosciuto)"
                    Else
                        sTextType = CStr(rwTipo("DSs"))
                    End If
                    trnType = New TreeNode(sTextType)
                    trnType.Name = sTipo
                    trnType.SelectedImageIndex = Me.iFolderIcon
                    trnType.ImageIndex = Me.iFolderIcon
                    Me.tvNormativa.Nodes.Add(trnType)
                Else
                    'RECUPERO NODO ESISTENTE
                    trnType = Me.tvNormativa.Nodes.Item(sTipo)
                    ' A new folder already has a Tag of Nothing; an existing one must have its "!"
                    ' mark cleared here, or the final sweep would delete it along with all its
                    ' children.
                    trnType.Tag = Nothing
                    'RECUPERO ELEMENTO
                    If trnType.Nodes.ContainsKey(sKey) Then
                        trn = trnType.Nodes.Item(sKey)
                    End If
                End If
            Else
                'NO FOLDER
                trnType = Nothing
            End If
            ' Folderless nodes (SYS or untyped rows) live at root level under their GUID, so they
            ' are searched for there when no folder child matched.
            If trn Is Nothing AndAlso Me.tvNormativa.Nodes.ContainsKey(sKey) Then
                'RECUPERO ELEMENTO
                trn = Me.tvNormativa.Nodes.Item(sKey)
            End If
            If Not trn Is Nothing Then
                'AGGIORNO POSIZIONE E CI
                trn.Text = row.CI
                trn.Tag = Nothing
                If index >= 0 Then
                    trn.SelectedImageIndex = index
                    trn.ImageIndex = index
                End If
            Else
                'CREO ELEMENTO
                trn = New TreeNode(row.CI)
                trn.Name = row.GUID.ToString()
                If index >= 0 Then
                    trn.SelectedImageIndex = index
                    trn.ImageIndex = index
                End If
                If trnType Is Nothing Then
                    'AGGANCIO IN TESTA SE NORMA
                    If Not row.IsSYSNull AndAlso row.SYS Then
                        ' Each new SYS node is inserted at position 0, so SYS rows end up above
                        ' the folders, in the reverse of their sort order.
                        Me.tvNormativa.Nodes.Insert(0, trn)
                    Else
                        Me.tvNormativa.Nodes.Add(trn)
                    End If
                Else
                    trnType.Nodes.Add(trn)
                End If
            End If
        Next

        'CANCELLO NODI TAGGATI
        For Each item In New ArrayList(Me.tvNormativa.Nodes)
            If Not item Is Nothing Then
                If Not item.Tag Is Nothing AndAlso item.Tag = "!" Then
                    'ELIMINA
                    Me.tvNormativa.Nodes.Remove(item)
                ElseIf item.Nodes.Count > 0 Then
                    For Each itemChild In New ArrayList(item.Nodes)
                        If Not itemChild Is Nothing AndAlso Not itemChild.Tag Is Nothing AndAlso itemChild.Tag = "!" Then
                            'ELIMINA
                            item.Nodes.Remove(itemChild)
                        End If
                    Next
                End If
            End If
        Next
        'RIPRISTINO RENDER
        Me.tvNormativa.ResumeLayout()
        Me.tvNormativa.Tag = String.Empty

    End Sub

    ''' <summary>
    ''' Builds one New menu item per row of the NormaTipo table, except "CKL". Each item's Tag holds
    ''' the type code that buNew_ButtonClick reads, and its icon uses the same "Nor"+code+"ZZZ" key
    ''' as the list icons.
    ''' </summary>
    Private Sub priCreateDropDownMenu()
        Dim tab As DataTable = BaseApp.Current.LocaleDataSet.Tables("NormaTipo")
        Dim key As String
        Dim sCode As String
        Dim sText As String
        Dim mnu As ToolStripMenuItem
        For Each row As DataRow In tab.Rows
            sCode = CStr(row("CI"))
            sText = CStr(row("DS"))
            If sCode <> "CKL" Then
                mnu = New ToolStripMenuItem(sText)
                key = "Nor" & sCode & "ZZZ"
                mnu.Name = "mnuNew" & sCode
                mnu.Tag = sCode
                ' The image is set only when the key exists in the small library, so types without
                ' an icon get a text-only item.
                If absIconManager.Current.Library(enIconSize.Small16).Images.ContainsKey(key) Then
                    mnu.Image = absIconManager.Current.Library(enIconSize.Small16).Images.Item(key)
                End If
                AddHandler mnu.Click, AddressOf Me.buNew_ButtonClick
                Me.buNew.DropDownItems.Add(mnu)
            End If
        Next
    End Sub

End Class
