<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmArchivio
    Inherits Jallavik.Framework.UI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmArchivio))
        Me.ContextMenuDock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuFloating = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDockable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabbedDocument = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAutoHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep001 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpzioni = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep002 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGroupAziende = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGroupProgetti = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAlberoBeta = New System.Windows.Forms.ToolStripMenuItem()
        Me.barDatabase = New System.Windows.Forms.ToolStrip()
        Me.buNew = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuNewMacchina = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewProgetto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewAzienda = New System.Windows.Forms.ToolStripMenuItem()
        Me.buManage = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuManageMacchina = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManageProgetto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManageAzienda = New System.Windows.Forms.ToolStripMenuItem()
        Me.panArchivio = New System.Windows.Forms.TableLayoutPanel()
        Me.labAzienda = New System.Windows.Forms.Label()
        Me.comAzienda = New Jallavik.Framework.UI.ucComboBox()
        Me.tvStruttura = New Aga.Controls.Tree.TreeViewAdv()
        Me.colFirst = New Aga.Controls.Tree.TreeColumn()
        Me.colSecond = New Aga.Controls.Tree.TreeColumn()
        Me.colStateIco = New Jallavik.Macchine.Core.UI.Tree.NodeStateIconAdv()
        Me.colText = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.colMoreData = New Aga.Controls.Tree.NodeControls.NodeTextBox()
        Me.colExp = New Aga.Controls.Tree.NodeControls.ExpandingIcon()
        Me.bsAziende = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsProgetto = New System.Windows.Forms.BindingSource(Me.components)
        Me.ContextMenuDock.SuspendLayout()
        Me.barDatabase.SuspendLayout()
        Me.panArchivio.SuspendLayout()
        CType(Me.bsAziende, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsProgetto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuDock
        '
        resources.ApplyResources(Me.ContextMenuDock, "ContextMenuDock")
        Me.ContextMenuDock.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFloating, Me.mnuDockable, Me.mnuTabbedDocument, Me.mnuAutoHide, Me.mnuHide, Me.sep001, Me.mnuOpzioni, Me.mnuAlberoBeta})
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
        'sep001
        '
        resources.ApplyResources(Me.sep001, "sep001")
        Me.sep001.Name = "sep001"
        '
        'mnuOpzioni
        '
        resources.ApplyResources(Me.mnuOpzioni, "mnuOpzioni")
        Me.mnuOpzioni.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowFilter, Me.sep002, Me.mnuGroupAziende, Me.mnuGroupProgetti})
        Me.mnuOpzioni.Name = "mnuOpzioni"
        '
        'mnuShowFilter
        '
        resources.ApplyResources(Me.mnuShowFilter, "mnuShowFilter")
        Me.mnuShowFilter.Checked = My.MySettings.Default.frmArchivioShowFilter
        Me.mnuShowFilter.CheckOnClick = True
        Me.mnuShowFilter.Name = "mnuShowFilter"
        '
        'sep002
        '
        resources.ApplyResources(Me.sep002, "sep002")
        Me.sep002.Name = "sep002"
        '
        'mnuGroupAziende
        '
        resources.ApplyResources(Me.mnuGroupAziende, "mnuGroupAziende")
        Me.mnuGroupAziende.Checked = My.MySettings.Default.frmArchivioGroupAziende
        Me.mnuGroupAziende.CheckOnClick = True
        Me.mnuGroupAziende.Name = "mnuGroupAziende"
        '
        'mnuGroupProgetti
        '
        resources.ApplyResources(Me.mnuGroupProgetti, "mnuGroupProgetti")
        Me.mnuGroupProgetti.Checked = My.MySettings.Default.frmArchivioGroupProgetti
        Me.mnuGroupProgetti.CheckOnClick = True
        Me.mnuGroupProgetti.Name = "mnuGroupProgetti"
        '
        'mnuAlberoBeta
        '
        resources.ApplyResources(Me.mnuAlberoBeta, "mnuAlberoBeta")
        Me.mnuAlberoBeta.Image = My.Resources.Resources.tbrBugs16
        Me.mnuAlberoBeta.Name = "mnuAlberoBeta"
        '
        'barDatabase
        '
        resources.ApplyResources(Me.barDatabase, "barDatabase")
        Me.barDatabase.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.buNew, Me.buManage})
        Me.barDatabase.Name = "barDatabase"
        '
        'buNew
        '
        resources.ApplyResources(Me.buNew, "buNew")
        Me.buNew.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewMacchina, Me.mnuNewProgetto, Me.mnuNewAzienda})
        Me.buNew.Image = My.Resources.Resources.tbrAdds16
        Me.buNew.Name = "buNew"
        '
        'mnuNewMacchina
        '
        resources.ApplyResources(Me.mnuNewMacchina, "mnuNewMacchina")
        Me.mnuNewMacchina.Name = "mnuNewMacchina"
        '
        'mnuNewProgetto
        '
        resources.ApplyResources(Me.mnuNewProgetto, "mnuNewProgetto")
        Me.mnuNewProgetto.Name = "mnuNewProgetto"
        '
        'mnuNewAzienda
        '
        resources.ApplyResources(Me.mnuNewAzienda, "mnuNewAzienda")
        Me.mnuNewAzienda.Name = "mnuNewAzienda"
        '
        'buManage
        '
        resources.ApplyResources(Me.buManage, "buManage")
        Me.buManage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuManageMacchina, Me.mnuManageProgetto, Me.mnuManageAzienda})
        Me.buManage.Image = My.Resources.Resources.tbrManages16
        Me.buManage.Name = "buManage"
        '
        'mnuManageMacchina
        '
        resources.ApplyResources(Me.mnuManageMacchina, "mnuManageMacchina")
        Me.mnuManageMacchina.Name = "mnuManageMacchina"
        '
        'mnuManageProgetto
        '
        resources.ApplyResources(Me.mnuManageProgetto, "mnuManageProgetto")
        Me.mnuManageProgetto.Name = "mnuManageProgetto"
        '
        'mnuManageAzienda
        '
        resources.ApplyResources(Me.mnuManageAzienda, "mnuManageAzienda")
        Me.mnuManageAzienda.Name = "mnuManageAzienda"
        '
        'panArchivio
        '
        resources.ApplyResources(Me.panArchivio, "panArchivio")
        Me.panArchivio.Controls.Add(Me.labAzienda, 0, 0)
        Me.panArchivio.Controls.Add(Me.comAzienda, 1, 0)
        Me.panArchivio.Controls.Add(Me.tvStruttura, 0, 1)
        Me.panArchivio.Name = "panArchivio"
        '
        'labAzienda
        '
        resources.ApplyResources(Me.labAzienda, "labAzienda")
        Me.labAzienda.ImageKey = CStr(Global.Jallavik.Framework.StringRes.TEA)
        Me.labAzienda.Name = "labAzienda"
        '
        'comAzienda
        '
        resources.ApplyResources(Me.comAzienda, "comAzienda")
        Me.comAzienda.DisplayIconMember = Nothing
        Me.comAzienda.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.comAzienda.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comAzienda.FormattingEnabled = True
        Me.comAzienda.ImageList = Nothing
        Me.comAzienda.Indent = 0
        Me.comAzienda.Name = "comAzienda"
        Me.comAzienda.TabStop = False
        '
        'tvStruttura
        '
        resources.ApplyResources(Me.tvStruttura, "tvStruttura")
        Me.tvStruttura.BackColor = System.Drawing.SystemColors.Window
        Me.tvStruttura.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvStruttura.Columns.Add(Me.colFirst)
        Me.tvStruttura.Columns.Add(Me.colSecond)
        Me.panArchivio.SetColumnSpan(Me.tvStruttura, 2)
        Me.tvStruttura.DefaultToolTipProvider = Nothing
        Me.tvStruttura.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvStruttura.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvStruttura.LoadOnDemand = True
        Me.tvStruttura.Model = Nothing
        Me.tvStruttura.Name = "tvStruttura"
        Me.tvStruttura.NodeControls.Add(Me.colStateIco)
        Me.tvStruttura.NodeControls.Add(Me.colText)
        Me.tvStruttura.NodeControls.Add(Me.colMoreData)
        Me.tvStruttura.NodeControls.Add(Me.colExp)
        Me.tvStruttura.RowHeight = 18
        Me.tvStruttura.SelectedNode = Nothing
        Me.tvStruttura.ShowNodeToolTips = True
        Me.tvStruttura.UseColumns = True
        '
        'colFirst
        '
        resources.ApplyResources(Me.colFirst, "colFirst")
        Me.colFirst.MinColumnWidth = 220
        Me.colFirst.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colSecond
        '
        resources.ApplyResources(Me.colSecond, "colSecond")
        Me.colSecond.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colStateIco
        '
        Me.colStateIco.DataPropertyName = "IconState"
        Me.colStateIco.ImageList = Nothing
        Me.colStateIco.LeftMargin = 1
        Me.colStateIco.ParentColumn = Me.colFirst
        Me.colStateIco.ScaleMode = Aga.Controls.Tree.ImageScaleMode.Clip
        '
        'colText
        '
        Me.colText.DataPropertyName = "Text"
        Me.colText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colText.IncrementalSearchEnabled = True
        Me.colText.LeftMargin = 1
        Me.colText.ParentColumn = Me.colFirst
        Me.colText.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.colText.TrimMultiLine = True
        '
        'colMoreData
        '
        Me.colMoreData.DataPropertyName = "MoreData"
        Me.colMoreData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colMoreData.IncrementalSearchEnabled = True
        Me.colMoreData.LeftMargin = 1
        Me.colMoreData.ParentColumn = Me.colSecond
        Me.colMoreData.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.colMoreData.VerticalAlign = Aga.Controls.Tree.VerticalAlignment.Top
        '
        'colExp
        '
        Me.colExp.LeftMargin = 0
        Me.colExp.ParentColumn = Nothing
        '
        'frmArchivio
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panArchivio)
        Me.Controls.Add(Me.barDatabase)
        Me.DockAreas = CType((((((Jallavik.Framework.UI.Docking.DockAreas.Float Or Jallavik.Framework.UI.Docking.DockAreas.DockLeft) _
            Or Jallavik.Framework.UI.Docking.DockAreas.DockRight) _
            Or Jallavik.Framework.UI.Docking.DockAreas.DockTop) _
            Or Jallavik.Framework.UI.Docking.DockAreas.DockBottom) _
            Or Jallavik.Framework.UI.Docking.DockAreas.Document), Jallavik.Framework.UI.Docking.DockAreas)
        Me.Name = "frmArchivio"
        Me.ShowHint = Jallavik.Framework.UI.Docking.DockState.Unknown
        Me.TabPageContextMenuStrip = Me.ContextMenuDock
        Me.TabText = "Archivio"
        Me.ContextMenuDock.ResumeLayout(False)
        Me.barDatabase.ResumeLayout(False)
        Me.barDatabase.PerformLayout()
        Me.panArchivio.ResumeLayout(False)
        Me.panArchivio.PerformLayout()
        CType(Me.bsAziende, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsProgetto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuDock As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuFloating As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDockable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabbedDocument As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAutoHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents barDatabase As System.Windows.Forms.ToolStrip
    Friend WithEvents buNew As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuNewMacchina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewProgetto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewAzienda As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents bsAziende As System.Windows.Forms.BindingSource
    Friend WithEvents bsProgetto As System.Windows.Forms.BindingSource

    Friend WithEvents sep001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpzioni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sep002 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuGroupAziende As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGroupProgetti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panArchivio As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents labAzienda As System.Windows.Forms.Label
    Friend WithEvents comAzienda As Jallavik.Framework.UI.ucComboBox
    Friend WithEvents buManage As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuManageMacchina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManageProgetto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManageAzienda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tvStruttura As Aga.Controls.Tree.TreeViewAdv
    Friend WithEvents mnuAlberoBeta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colStateIco As Jallavik.Macchine.Core.UI.Tree.NodeStateIconAdv
    Friend WithEvents colText As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents colExp As Aga.Controls.Tree.NodeControls.ExpandingIcon
    Friend WithEvents colMoreData As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents colFirst As Aga.Controls.Tree.TreeColumn
    Friend WithEvents colSecond As Aga.Controls.Tree.TreeColumn

End Class
