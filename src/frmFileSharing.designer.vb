<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileSharing
    Inherits Jallavik.Framework.UI.Docking.DockContent

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileSharing))
        Me.ContextMenuDock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuFloating = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDockable = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTabbedDocument = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAutoHide = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHide = New System.Windows.Forms.ToolStripMenuItem
        Me.tabFilter = New Jallavik.Framework.UI.Tabs.TabStrip
        Me.pagDownload = New Jallavik.Framework.UI.Tabs.TabStripButton
        Me.pagUpload = New Jallavik.Framework.UI.Tabs.TabStripButton
        Me.buPlay = New System.Windows.Forms.ToolStripButton
        Me.buPause = New System.Windows.Forms.ToolStripButton
        Me.buPlayAll = New System.Windows.Forms.ToolStripButton
        Me.buShutDown = New System.Windows.Forms.ToolStripButton
        Me.grdTransfer = New Jallavik.Framework.UI.ucDataListView
        Me.ContextMenuDock.SuspendLayout()
        Me.tabFilter.SuspendLayout()
        CType(Me.grdTransfer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuDock
        '
        resources.ApplyResources(Me.ContextMenuDock, "ContextMenuDock")
        Me.ContextMenuDock.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFloating, Me.mnuDockable, Me.mnuTabbedDocument, Me.mnuAutoHide, Me.mnuHide})
        Me.ContextMenuDock.Name = "ContextMenuStrip1"
        '
        'mnuFloating
        '
        resources.ApplyResources(Me.mnuFloating, "mnuFloating")
        Me.mnuFloating.CheckOnClick = True
        Me.mnuFloating.Name = "mnuFloating"
        '
        'mnuDockable
        '
        resources.ApplyResources(Me.mnuDockable, "mnuDockable")
        Me.mnuDockable.Checked = True
        Me.mnuDockable.CheckOnClick = True
        Me.mnuDockable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuDockable.Name = "mnuDockable"
        '
        'mnuTabbedDocument
        '
        resources.ApplyResources(Me.mnuTabbedDocument, "mnuTabbedDocument")
        Me.mnuTabbedDocument.CheckOnClick = True
        Me.mnuTabbedDocument.Name = "mnuTabbedDocument"
        '
        'mnuAutoHide
        '
        resources.ApplyResources(Me.mnuAutoHide, "mnuAutoHide")
        Me.mnuAutoHide.CheckOnClick = True
        Me.mnuAutoHide.Name = "mnuAutoHide"
        '
        'mnuHide
        '
        resources.ApplyResources(Me.mnuHide, "mnuHide")
        Me.mnuHide.CheckOnClick = True
        Me.mnuHide.Name = "mnuHide"
        '
        'tabFilter
        '
        resources.ApplyResources(Me.tabFilter, "tabFilter")
        Me.tabFilter.FlipButtons = False
        Me.tabFilter.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tabFilter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pagDownload, Me.pagUpload, Me.buPlay, Me.buPause, Me.buPlayAll, Me.buShutDown})
        Me.tabFilter.Name = "tabFilter"
        Me.tabFilter.RenderStyle = System.Windows.Forms.ToolStripRenderMode.System
        Me.tabFilter.SelectedTab = Me.pagDownload
        Me.tabFilter.UseVisualStyles = True
        '
        'pagDownload
        '
        resources.ApplyResources(Me.pagDownload, "pagDownload")
        Me.pagDownload.Checked = True
        Me.pagDownload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.pagDownload.HotTextColor = System.Drawing.SystemColors.ControlText
        Me.pagDownload.IsSelected = True
        Me.pagDownload.Margin = New System.Windows.Forms.Padding(0)
        Me.pagDownload.Name = "pagDownload"
        Me.pagDownload.Padding = New System.Windows.Forms.Padding(0)
        Me.pagDownload.SelectedFont = New System.Drawing.Font("Tahoma", 8.25!)
        Me.pagDownload.SelectedTextColor = System.Drawing.SystemColors.ControlText
        '
        'pagUpload
        '
        resources.ApplyResources(Me.pagUpload, "pagUpload")
        Me.pagUpload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.pagUpload.HotTextColor = System.Drawing.SystemColors.ControlText
        Me.pagUpload.IsSelected = False
        Me.pagUpload.Margin = New System.Windows.Forms.Padding(0)
        Me.pagUpload.Name = "pagUpload"
        Me.pagUpload.Padding = New System.Windows.Forms.Padding(0)
        Me.pagUpload.SelectedFont = New System.Drawing.Font("Tahoma", 8.25!)
        Me.pagUpload.SelectedTextColor = System.Drawing.SystemColors.ControlText
        '
        'buPlay
        '
        resources.ApplyResources(Me.buPlay, "buPlay")
        Me.buPlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buPlay.Image = My.Resources.Resources.tbrPlays16
        Me.buPlay.Name = "buPlay"
        '
        'buPause
        '
        resources.ApplyResources(Me.buPause, "buPause")
        Me.buPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buPause.Image = My.Resources.Resources.tbrPauses16
        Me.buPause.Name = "buPause"
        '
        'buPlayAll
        '
        resources.ApplyResources(Me.buPlayAll, "buPlayAll")
        Me.buPlayAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buPlayAll.Image = My.Resources.Resources.tbrPlayAlls16
        Me.buPlayAll.Name = "buPlayAll"
        '
        'buShutDown
        '
        resources.ApplyResources(Me.buShutDown, "buShutDown")
        Me.buShutDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.buShutDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buShutDown.Image = My.Resources.Resources.tbrShutDowns16
        Me.buShutDown.Name = "buShutDown"
        '
        'grdTransfer
        '
        resources.ApplyResources(Me.grdTransfer, "grdTransfer")
        Me.grdTransfer.AllowWordWrap = False
        Me.grdTransfer.BindingSourceDataMember = Nothing
        Me.grdTransfer.BindingSourceDataSource = Nothing
        Me.grdTransfer.BindingSourceFilter = Nothing
        Me.grdTransfer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdTransfer.ColumnCheckVisible = False
        Me.grdTransfer.ColumnIconVisible = False
        Me.grdTransfer.ColumnRadioVisible = False
        Me.grdTransfer.DataSource = Nothing
        Me.grdTransfer.FullRowSelect = True
        Me.grdTransfer.GridLines = True
        Me.grdTransfer.HideSelection = False
        Me.grdTransfer.MultiSelect = False
        Me.grdTransfer.Name = "grdTransfer"
        Me.grdTransfer.Overlay = Nothing
        Me.grdTransfer.OverlayText.Text = resources.GetString("resource.Text")
        Me.grdTransfer.OwnerDraw = True
        Me.grdTransfer.PrimaryKeyName = "GUID"
        Me.grdTransfer.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.Submenu
        Me.grdTransfer.SelectedColumnTint = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.grdTransfer.ShowCommandMenuOnRightClick = True
        Me.grdTransfer.TableLayout = Nothing
        Me.grdTransfer.TintSortColumn = True
        Me.grdTransfer.UseCompatibleStateImageBehavior = False
        Me.grdTransfer.UseCustomSelectionColors = True
        Me.grdTransfer.UseFiltering = True
        Me.grdTransfer.View = System.Windows.Forms.View.Details
        '
        'frmFileSharing
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdTransfer)
        Me.Controls.Add(Me.tabFilter)
        Me.Name = "frmFileSharing"
        Me.TabPageContextMenuStrip = Me.ContextMenuDock
        Me.TabText = "File Sharing"
        Me.ContextMenuDock.ResumeLayout(False)
        Me.tabFilter.ResumeLayout(False)
        Me.tabFilter.PerformLayout()
        CType(Me.grdTransfer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuDock As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuFloating As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDockable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabbedDocument As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAutoHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabFilter As Jallavik.Framework.UI.Tabs.TabStrip
    Friend WithEvents pagDownload As Jallavik.Framework.UI.Tabs.TabStripButton
    Friend WithEvents pagUpload As Jallavik.Framework.UI.Tabs.TabStripButton
    Friend WithEvents buPlay As System.Windows.Forms.ToolStripButton
    Friend WithEvents buPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents buPlayAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents buShutDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents grdTransfer As Jallavik.Framework.UI.ucDataListView

End Class
