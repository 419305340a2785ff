' Shows the check-list standards (Norma rows of type CKL) as a docked tree, and asks a host window
' manager to open detail, creation and management forms through the eOpenForm event. ReloadTree
' fills the dataset through the data-object factory and rebuilds the tree in place with a
' mark-and-sweep pass, so existing nodes are kept and updated instead of recreated. Node names
' hold either a check-list type (folder nodes) or a GUID string (check-list nodes), and the icon
' index tells the two apart. A "!" value in the tree's Tag suppresses the AfterSelect reaction
' while the tree is changed in code.
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Framework.App
Imports Jallavik.Macchine.Datasets
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Core

Public Class frmCheckList
    Inherits Jallavik.Framework.UI.Docking.DockContent
    Implements IWinManagerHelper

    ' ** Private var
    Private ds As New Jallavik.Macchine.Datasets.cemfuDataSet
    ''' <summary>
    ''' Creates the data objects used to fill ds; ReloadTree builds its "Norma" object here on every
    ''' reload.
    ''' </summary>
    Private factory As New DataObjectFactory("cemfu", System.Windows.Forms.Application.StartupPath)

    ''' <summary>
    ''' Image indexes into the small icon library, resolved in the constructor; -1 means the key was
    ''' not found, and AfterSelect compares node ImageIndex against these to decide between folder
    ''' and check-list behaviour.
    ''' </summary>
    Private iFolderIcon As Integer = -1
    Private iCheckListIcon As Integer = -1

#Region "Eventi"

#Region "Oggetti e Pro"

    ''' <summary>
    ''' Raises eOpenForm only when a handler is registered, so with no host the call does nothing;
    ''' the shorter overloads below fill in Guid.Empty and no parameters.
    ''' </summary>
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, ByVal gGUID As System.Guid, ByVal dicPara As Dictionary(Of String, Object))
        If Me.Events("eOpenForm") IsNot Nothing Then
            Dim ev As New OpenDocFormEventArgs(sObject, gGUID)
            If Not (dicPara Is Nothing) Then ev.Parameters = dicPara
            RaiseEvent eOpenForm(Me, ev)
        End If
    End Sub
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String)
        OnOpenDOC(sObject, Guid.Empty, Nothing)
    End Sub
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, ByVal gGUID As System.Guid)
        OnOpenDOC(sObject, gGUID, Nothing)
    End Sub
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, ByVal dicPara As Dictionary(Of String, Object))
        OnOpenDOC(sObject, Guid.Empty, dicPara)
    End Sub

    ''' <summary>
    ''' Same pattern as OnOpenDOC, but returns the FormResult the handler left on the event args;
    ''' with no handler it returns DialogResult.None, which callers treat as "not OK".
    ''' </summary>
    Protected Overridable Function OnOpenPRO(ByVal sObject As String, ByVal gGUID As System.Guid, ByVal dicPara As Dictionary(Of String, Object)) As Windows.Forms.DialogResult
        If Me.Events("eOpenForm") IsNot Nothing Then
            Dim ev As New OpenProFormEventArgs(sObject, gGUID)
            If Not (dicPara Is Nothing) Then ev.Parameters = dicPara
            RaiseEvent eOpenForm(Me, ev)
            Return ev.FormResult
        End If
        Return Windows.Forms.DialogResult.None
    End Function
    Protected Overridable Function OnOpenPRO(ByVal sObject As String) As Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, Guid.Empty, Nothing)
    End Function
    Protected Overridable Function OnOpenPRO(ByVal sObject As String, ByVal dicPara As Dictionary(Of String, Object)) As Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, Guid.Empty, dicPara)
    End Function
    Protected Overridable Function OnOpenPRO(ByVal sObject As String, ByVal gGUID As System.Guid) As Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, gGUID, Nothing)
    End Function

    ''' <summary>
    ''' Opens a management (list) form; sFilter is a filter expression such as " Tipo = 'CKL' ", and
    ''' the overloads pass String.Empty for any filter or parent not given.
    ''' </summary>
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String, ByVal sFilter As String, ByVal dicPara As Dictionary(Of String, Object))
        If Me.Events("eOpenForm") IsNot Nothing Then
            Dim ev As New OpenManFormEventArgs(sObject, sObjectParent, sFilter)
            If Not (dicPara Is Nothing) Then ev.Parameters = dicPara
            RaiseEvent eOpenForm(Me, ev)
        End If
    End Sub
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String, ByVal dicPara As Dictionary(Of String, Object))
        OnOpenMAN(sObject, sObjectParent, String.Empty, dicPara)
    End Sub
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal sObjectParent As String)
        OnOpenMAN(sObject, sObjectParent, String.Empty, Nothing)
    End Sub
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, ByVal dicPara As Dictionary(Of String, Object))
        OnOpenMAN(sObject, String.Empty, String.Empty, dicPara)
    End Sub

    ''' <summary>
    ''' Stores the delegate in the component's EventHandlerList under the string key "eOpenForm",
    ''' the same literal the On* methods use to test whether anyone is listening.
    ''' </summary>
    Public Custom Event eOpenForm As OpenFormEventHandler(Of OpenFormEventArgs) Implements IWinManagerHelper.eOpenForm
        AddHandler(ByVal value As OpenFormEventHandler(Of OpenFormEventArgs))
            Dim evHandler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If evHandler Is Nothing Then
                Me.Events.AddHandler("eOpenForm", value)
            Else
                ' Combines the new handler with the existing one so several listeners all receive
                ' each request.
                Me.Events("eOpenForm") = CType([Delegate].Combine(evHandler, value), OpenFormEventHandler(Of OpenFormEventArgs))
            End If
        End AddHandler
        RemoveHandler(ByVal value As OpenFormEventHandler(Of OpenFormEventArgs))
            Dim evHandler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If evHandler Is Nothing Then
                Me.Events.RemoveHandler("eOpenForm", value)
            Else
                ' Delegate.Remove returns Nothing when the last handler goes, which makes the On*
                ' methods treat the event as unhandled again.
                Me.Events("eOpenForm") = CType([Delegate].Remove(evHandler, value), OpenFormEventHandler(Of OpenFormEventArgs))
            End If
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As OpenFormEventArgs)
            Dim evHandler As OpenFormEventHandler(Of OpenFormEventArgs) = CType(Me.Events("eOpenForm"), OpenFormEventHandler(Of OpenFormEventArgs))
            If evHandler IsNot Nothing Then
                evHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
#End Region

#Region " DocTab ContextMenu "

    Private Sub FloatingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFloating.Click
        DockState = DockState.Float
    End Sub

    Private Sub DockableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDockable.Click
        ' ShowHint holds the docking position the content prefers, so this returns the window to
        ' its default docked place.
        DockState = ShowHint
    End Sub

    Private Sub HideToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHide.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Only the four docked sides have an auto-hide counterpart; in Float or Document state the
    ''' click leaves DockState unchanged.
    ''' </summary>
    Private Sub AutoHideToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoHide.Click
        Select Case DockState
            Case DockState.DockLeft
                DockState = DockState.DockLeftAutoHide
            Case DockState.DockTop
                DockState = DockState.DockTopAutoHide
            Case DockState.DockRight
                DockState = DockState.DockRightAutoHide
            Case DockState.DockBottom
                DockState = DockState.DockBottomAutoHide
        End Select
    End Sub

    Private Sub TabbedDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabbedDocument.Click
        DockState = DockState.Document
    End Sub

#End Region


#End Region

#Region "Form"

    Private Sub frmCheckList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ReloadTree()
        ' Clears the selection left after loading so that no node appears selected until the user
        ' picks one.
        tvCheckList.SelectedNode = Nothing
    End Sub

    Private Sub frmCheckList_DockStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DockStateChanged
        ' Unchecks every entry first so that exactly one menu item reflects the new state after
        ' the Select Case below.
        For Each men As Windows.Forms.ToolStripMenuItem In ContextMenuDock.Items
            men.Checked = False
        Next

        Select Case DockState
            Case DockState.Document
                mnuTabbedDocument.Checked = True

            Case DockState.Float
                mnuFloating.Checked = True

            Case DockState.DockBottomAutoHide, DockState.DockLeftAutoHide, DockState.DockRightAutoHide, DockState.DockTopAutoHide
                mnuAutoHide.Checked = True

            Case DockState.DockBottom, DockState.DockLeft, DockState.DockRight, DockState.DockTop
                mnuDockable.Checked = True

        End Select
    End Sub
#End Region

#Region "Subs"

    Private Sub buNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buNew.Click
        Dim dicPara As New Dictionary(Of String, Object)(1)
        ' TIPO=CKL tells the opened Norma form to create a check-list; the tree is reloaded only
        ' when that form reports OK.
        dicPara.Add("TIPO", "CKL")
        If OnOpenPRO("Norma", dicPara) = Windows.Forms.DialogResult.OK Then
            ReloadTree()
        End If
    End Sub

    Private Sub buManage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buManage.Click
        Dim dicPar As New Dictionary(Of String, Object)
        dicPar.Add("TitleWin", BaseApp.GetString("Gestione check list"))
        dicPar.Add("TitleBig", BaseApp.GetString("Tutte le check list"))
        dicPar.Add("ICON32", Jallavik.Framework.UI.Icons.absIconManager.Current.Library(Jallavik.Framework.UI.Icons.enIconSize.Big).Images("NorCKLZZZ"))
        dicPar.Add("IMAGELIST.NAME", "NormaTipo")
        dicPar.Add("IMAGELIST.FORMAT", "16;24;32;48;")
        dicPar.Add("ORDER", " Tipo ASC, CI ASC ")
        ' Opens the Norma manager limited to check-lists, sorted by type then CI, with its titles
        ' and icon passed through the parameter dictionary.
        OnOpenMAN("Norma", String.Empty, " Tipo = 'CKL' ", dicPar)
    End Sub

    Private Sub tvCheckList_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvCheckList.AfterSelect
        ' "!" is set while ReloadTree or EnsureVisibleInTree change the selection in code, so
        ' those changes do not open forms.
        If tvCheckList.Tag <> "!" Then
            If Not tvCheckList.SelectedNode Is Nothing Then
                Dim sObject As String = tvCheckList.SelectedNode.Name
                ' A folder node's Name is its TipoCheckList, so selecting it opens the manager
                ' filtered to that type; single quotes are doubled so a type such as O'Neil
                ' becomes 'O''Neil' inside the filter.
                If tvCheckList.SelectedNode.ImageIndex = iFolderIcon Then
                    Dim dicPar As New Dictionary(Of String, Object)
                    Dim sFiltro As String = " TipoCheckList = '" & sObject.Replace("'", "''") & "' "
                    dicPar.Add("TitleWin", String.Format(BaseApp.GetString("Gestione {0}"), tvCheckList.SelectedNode.Text))
                    dicPar.Add("TitleBig", tvCheckList.SelectedNode.Text)
                    dicPar.Add("ICON32", Jallavik.Framework.UI.Icons.absIconManager.Current.Library(Jallavik.Framework.UI.Icons.enIconSize.Big).Images("NorCKLZZZ"))
                    dicPar.Add("IMAGELIST.NAME", "NormaTipo")
                    dicPar.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                    dicPar.Add("ORDER", " Tipo ASC, CI ASC ")
                    OnOpenMAN("Norma", String.Empty, sFiltro, dicPar)
                ElseIf tvCheckList.SelectedNode.ImageIndex = iCheckListIcon Then
                    ' Check-list nodes are named with the row GUID in ReloadTree, so the name
                    ' parses back into the Guid of the document to open.
                    OnOpenDOC("Norma", New Guid(sObject))
                End If
            End If
        End If
    End Sub
#End Region


    Public Overloads Function EnsureVisibleInTree(ByVal nObject As Object) As Boolean Implements IWinManagerHelper.EnsureVisibleInTree
        ' This overload never locates a node and always reports False.
        Return False
    End Function

    ''' <summary>
    ''' Looks for the node named with the GUID string among the root nodes and one level of
    ''' children, which matches the two-level tree ReloadTree builds.
    ''' </summary>
    Public Overloads Function EnsureVisibleInTree(ByVal sOggetto As String, ByVal gGUID As System.Guid, ByVal boEventi As Boolean, ByVal boEspandi As Boolean) As Boolean Implements IWinManagerHelper.EnsureVisibleInTree
        Dim bResult As Boolean = False
        Dim nNode As TreeNode = Nothing

        If sOggetto = "Norma" Then
            For Each nRoot As TreeNode In tvCheckList.Nodes
                If nRoot.Name = gGUID.ToString Then
                    nNode = nRoot
                    Exit For
                ElseIf nRoot.Nodes.Count > 0 Then
                    For Each nChild As TreeNode In nRoot.Nodes
                        If nChild.Name = gGUID.ToString Then
                            nNode = nChild
                            Exit For
                        End If
                    Next
                End If
            Next
        End If

        If Not nNode Is Nothing Then
            ' When boEventi is True the Tag is set to "!", so selecting the node does not trigger
            ' AfterSelect's form opening.
            If boEventi Then tvCheckList.Tag = "!"

            tvCheckList.SelectedNode = nNode
            nNode.EnsureVisible()

            bResult = True
        End If
        ' The Tag is cleared whether or not a node was found, so later user selections react
        ' again.
        tvCheckList.Tag = String.Empty

        Return bResult
    End Function

    Public Function ReloadTree(ByVal sOggetto As String, ByVal gGUID As System.Guid) As Boolean Implements IWinManagerHelper.ReloadTree
        ' A request for "Norma", "*" or an empty object name causes a full reload; the GUID is not
        ' used, and any other object name returns False so the caller knows nothing was done.
        If sOggetto = "Norma" Or sOggetto = "*" Or String.IsNullOrEmpty(sOggetto) Then
            ReloadTree()
            Return True
        Else
            Return False
        End If
    End Function


#Region "Sub New e finalize"
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        Me.TabText = Me.Text
        ' Closing the window hides it, so the same instance and its tree survive and can be shown
        ' again.
        Me.HideOnClose = True

        tvCheckList.ImageList = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(Jallavik.Framework.UI.Icons.enIconSize.Small)

        ' IndexOfKey returns -1 for a missing key; the Catch sets both indexes to -1 as well if
        ' the icon library lookup fails.
        Try
            'aggiungo le icone ala treeview
            iFolderIcon = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(Jallavik.Framework.UI.Icons.enIconSize.Small).Images.IndexOfKey("CapOPE")
            iCheckListIcon = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(Jallavik.Framework.UI.Icons.enIconSize.Small).Images.IndexOfKey("NorCKLZZZ")
        Catch ex As Exception
            iFolderIcon = -1
            iCheckListIcon = -1
        End Try


    End Sub
#End Region

    Public Sub ReloadTree()
        ' Runs only while the form is visible; a hidden instance keeps its current nodes until it
        ' is reloaded while shown.
        If Not Me Is Nothing AndAlso Me.Visible Then

            ' Suppresses AfterSelect while nodes are added and removed below, because those
            ' changes can move the selection.
            tvCheckList.Tag = "!"
            tvCheckList.SuspendLayout()

            ' Mark phase: every existing node is tagged "!" and stays so unless a data row below
            ' claims it again, in which case its Tag is reset to Nothing.
            For Each nRoot As TreeNode In tvCheckList.Nodes
                nRoot.Tag = "!"
                If nRoot.Nodes.Count > 0 Then
                    For Each nChild As TreeNode In nRoot.Nodes
                        nChild.Tag = "!"
                    Next
                End If
            Next

            'carico tutti le norme con tipo CHL
            Dim oNorma As IDataObject(Of DataSet) = factory.Create("Norma")
            Dim cmd As New DataObjectCommand("GetNormativa", Nothing, New String() {"Norma"})
            oNorma.Fill(ds, cmd)

            Dim dtNor As cemfuDataSet.NormaDataTable = ds.Norma
            ' Only CKL rows are used; sorting by type and CI means new nodes are added in CI order
            ' within each folder and among the root nodes.
            Dim aCheckList() As cemfuDataSet.NormaRow = dtNor.Select(" Tipo = 'CKL' ", " TipoCheckList ASC, CI ASC ")


            For Each normaRow As cemfuDataSet.NormaRow In aCheckList
                Dim nFolder As TreeNode = Nothing
                Dim nChild As TreeNode = Nothing
                Dim sGUID As String = normaRow.GUID.ToString
                Dim sTipoCheckList As String = String.Empty

                ' A row goes into a folder only when it has a non-blank TipoCheckList and is not a
                ' SYS row; SYS rows and rows without a type are placed at root level.
                If Not normaRow.IsTipoCheckListNull AndAlso normaRow.TipoCheckList.Trim <> String.Empty Then
                    sTipoCheckList = normaRow.TipoCheckList
                    If Not normaRow.IsSYSNull AndAlso normaRow.SYS Then

                        nFolder = Nothing
                    Else

                        'cerco se esiste il folder del tipo oppertore
                        If Not tvCheckList.Nodes.ContainsKey(sTipoCheckList) Then
                            'se non esiste provo a crearlo
                            nFolder = New TreeNode(sTipoCheckList)
                            nFolder.Name = sTipoCheckList
                            nFolder.SelectedImageIndex = iFolderIcon
                            nFolder.ImageIndex = iFolderIcon
                            tvCheckList.Nodes.Add(nFolder)
                        Else
                            ' Reusing the folder unmarks it and looks for this row's node among
                            ' its children, so an existing child keeps its place and state.
                            nFolder = tvCheckList.Nodes.Item(sTipoCheckList)
                            nFolder.Tag = Nothing
                            If nFolder.Nodes.ContainsKey(sGUID) Then
                                nChild = nFolder.Nodes.Item(sGUID)
                            End If
                        End If
                    End If
                Else
                    nFolder = Nothing
                End If
                'creo il nodo della norma

                'potrebbe già esistere come figlio di un folder, oppure come unico nodo
                If nChild Is Nothing AndAlso tvCheckList.Nodes.ContainsKey(sGUID) Then
                    nChild = tvCheckList.Nodes.Item(sGUID)
                End If

                If Not nChild Is Nothing Then
                    ' An existing node only gets its text refreshed and its mark cleared; its
                    ' position is not changed.
                    nChild.Text = normaRow.CI
                    nChild.Tag = Nothing
                Else
                    nChild = New TreeNode(normaRow.CI)
                    nChild.Name = normaRow.GUID.ToString
                    If iCheckListIcon >= 0 Then
                        nChild.SelectedImageIndex = iCheckListIcon
                        nChild.ImageIndex = iCheckListIcon
                    End If
                    If nFolder Is Nothing Then
                        If Not normaRow.IsSYSNull AndAlso normaRow.SYS Then
                            ' New SYS nodes are put at the top; since each is inserted at index 0,
                            ' for sorted SYS rows X then Y the result is Y above X.
                            tvCheckList.Nodes.Insert(0, nChild)
                        Else
                            tvCheckList.Nodes.Add(nChild)
                        End If
                    Else
                        nFolder.Nodes.Add(nChild)
                    End If
                End If
            Next

            'A questo punto si dovrebbe fare una sorta di garbage finale.
            'tutti i nodi, folder o solo, che presentano tag "!" devono essere rimossi dato che orfani dei loro coniugi
            For iItem As Integer = tvCheckList.Nodes.Count - 1 To 0 Step -1
                Dim nItem As TreeNode = tvCheckList.Nodes(iItem)
                If Not nItem Is Nothing Then
                    If Not nItem.Tag Is Nothing AndAlso nItem.Tag = "!" Then
                        tvCheckList.Nodes.Remove(nItem)
                    ElseIf nItem.Nodes.Count > 0 Then
                        For iChild As Integer = nItem.Nodes.Count - 1 To 0 Step -1
                            Dim nChild As TreeNode = nItem.Nodes(iChild)
                            ' Inside a folder that is kept, only the children that no row
                            ' reclaimed are removed.
                            If Not nChild Is Nothing AndAlso Not nChild.Tag Is Nothing AndAlso nChild.Tag = "!" Then
                                nItem.Nodes.Remove(nChild)
                            End If
                        Next
                    End If
                End If
            Next

            tvCheckList.ResumeLayout()
            ' Re-enables the AfterSelect reaction once the tree matches the data again.
            tvCheckList.Tag = String.Empty
        End If

    End Sub

End Class
