<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportNorma
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportNorma))
        Me.buOk = New System.Windows.Forms.Button
        Me.buCancel = New System.Windows.Forms.Button
        Me.panOri = New System.Windows.Forms.GroupBox
        Me.labFileError = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.buBrowse = New System.Windows.Forms.Button
        Me.panPreview = New System.Windows.Forms.GroupBox
        Me.grdPreview = New Jallavik.Framework.UI.ucDataListView
        Me.labPreview = New System.Windows.Forms.Label
        Me.panProgresso = New System.Windows.Forms.GroupBox
        Me.cheSimulation = New System.Windows.Forms.CheckBox
        Me.buDetail = New System.Windows.Forms.Button
        Me.proProgresso = New Jallavik.Framework.UI.ucCustomProgressBar
        Me.labProgresso = New System.Windows.Forms.Label
        Me.diaOpen = New System.Windows.Forms.OpenFileDialog
        Me.labAvvisoSimulato = New System.Windows.Forms.Label
        Me.panTitolo = New System.Windows.Forms.Panel
        Me.labJunk = New System.Windows.Forms.Label
        Me.picIco = New System.Windows.Forms.PictureBox
        Me.buHelp = New System.Windows.Forms.Button
        Me.hlpProv = New System.Windows.Forms.HelpProvider
        Me.buImportConfig = New System.Windows.Forms.Button
        Me.panOri.SuspendLayout()
        Me.panPreview.SuspendLayout()
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panProgresso.SuspendLayout()
        Me.panTitolo.SuspendLayout()
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buOk
        '
        resources.ApplyResources(Me.buOk, "buOk")
        Me.buOk.Name = "buOk"
        Me.hlpProv.SetShowHelp(Me.buOk, CType(resources.GetObject("buOk.ShowHelp"), Boolean))
        Me.buOk.UseVisualStyleBackColor = True
        '
        'buCancel
        '
        resources.ApplyResources(Me.buCancel, "buCancel")
        Me.buCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buCancel.Name = "buCancel"
        Me.hlpProv.SetShowHelp(Me.buCancel, CType(resources.GetObject("buCancel.ShowHelp"), Boolean))
        Me.buCancel.UseVisualStyleBackColor = True
        '
        'panOri
        '
        resources.ApplyResources(Me.panOri, "panOri")
        Me.panOri.Controls.Add(Me.labFileError)
        Me.panOri.Controls.Add(Me.txtFileName)
        Me.panOri.Controls.Add(Me.buBrowse)
        Me.panOri.Name = "panOri"
        Me.hlpProv.SetShowHelp(Me.panOri, CType(resources.GetObject("panOri.ShowHelp"), Boolean))
        Me.panOri.TabStop = False
        '
        'labFileError
        '
        resources.ApplyResources(Me.labFileError, "labFileError")
        Me.labFileError.Name = "labFileError"
        Me.hlpProv.SetShowHelp(Me.labFileError, CType(resources.GetObject("labFileError.ShowHelp"), Boolean))
        '
        'txtFileName
        '
        resources.ApplyResources(Me.txtFileName, "txtFileName")
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.hlpProv.SetShowHelp(Me.txtFileName, CType(resources.GetObject("txtFileName.ShowHelp"), Boolean))
        '
        'buBrowse
        '
        resources.ApplyResources(Me.buBrowse, "buBrowse")
        Me.buBrowse.Name = "buBrowse"
        Me.hlpProv.SetShowHelp(Me.buBrowse, CType(resources.GetObject("buBrowse.ShowHelp"), Boolean))
        Me.buBrowse.UseVisualStyleBackColor = True
        '
        'panPreview
        '
        resources.ApplyResources(Me.panPreview, "panPreview")
        Me.panPreview.Controls.Add(Me.grdPreview)
        Me.panPreview.Controls.Add(Me.labPreview)
        Me.panPreview.Name = "panPreview"
        Me.hlpProv.SetShowHelp(Me.panPreview, CType(resources.GetObject("panPreview.ShowHelp"), Boolean))
        Me.panPreview.TabStop = False
        '
        'grdPreview
        '
        Me.grdPreview.AllowWordWrap = False
        resources.ApplyResources(Me.grdPreview, "grdPreview")
        Me.grdPreview.BindingSourceDataMember = Nothing
        Me.grdPreview.BindingSourceDataSource = Nothing
        Me.grdPreview.BindingSourceFilter = Nothing
        Me.grdPreview.ColumnCheckVisible = False
        Me.grdPreview.ColumnIconVisible = False
        Me.grdPreview.ColumnRadioVisible = False
        Me.grdPreview.DataSource = Nothing
        Me.grdPreview.FullRowSelect = True
        Me.grdPreview.GridLines = True
        Me.grdPreview.HideSelection = False
        Me.grdPreview.MultiSelect = False
        Me.grdPreview.Name = "grdPreview"
        Me.grdPreview.Overlay = Nothing
        Me.grdPreview.OwnerDraw = True
        Me.grdPreview.PrimaryKeyName = "GUID"
        Me.grdPreview.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.Submenu
        Me.grdPreview.SelectedColumnTint = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.grdPreview.ShowCommandMenuOnRightClick = True
        Me.grdPreview.ShowGroups = False
        Me.hlpProv.SetShowHelp(Me.grdPreview, CType(resources.GetObject("grdPreview.ShowHelp"), Boolean))
        Me.grdPreview.TableLayout = Nothing
        Me.grdPreview.TintSortColumn = True
        Me.grdPreview.UseCompatibleStateImageBehavior = False
        Me.grdPreview.UseCustomSelectionColors = True
        Me.grdPreview.UseFiltering = True
        Me.grdPreview.View = System.Windows.Forms.View.Details
        '
        'labPreview
        '
        resources.ApplyResources(Me.labPreview, "labPreview")
        Me.labPreview.Name = "labPreview"
        Me.hlpProv.SetShowHelp(Me.labPreview, CType(resources.GetObject("labPreview.ShowHelp"), Boolean))
        '
        'panProgresso
        '
        resources.ApplyResources(Me.panProgresso, "panProgresso")
        Me.panProgresso.Controls.Add(Me.buImportConfig)
        Me.panProgresso.Controls.Add(Me.cheSimulation)
        Me.panProgresso.Controls.Add(Me.buDetail)
        Me.panProgresso.Controls.Add(Me.proProgresso)
        Me.panProgresso.Controls.Add(Me.labProgresso)
        Me.panProgresso.Name = "panProgresso"
        Me.hlpProv.SetShowHelp(Me.panProgresso, CType(resources.GetObject("panProgresso.ShowHelp"), Boolean))
        Me.panProgresso.TabStop = False
        '
        'cheSimulation
        '
        resources.ApplyResources(Me.cheSimulation, "cheSimulation")
        Me.cheSimulation.Name = "cheSimulation"
        Me.hlpProv.SetShowHelp(Me.cheSimulation, CType(resources.GetObject("cheSimulation.ShowHelp"), Boolean))
        Me.cheSimulation.UseVisualStyleBackColor = True
        '
        'buDetail
        '
        resources.ApplyResources(Me.buDetail, "buDetail")
        Me.buDetail.Name = "buDetail"
        Me.hlpProv.SetShowHelp(Me.buDetail, CType(resources.GetObject("buDetail.ShowHelp"), Boolean))
        Me.buDetail.UseVisualStyleBackColor = True
        '
        'proProgresso
        '
        resources.ApplyResources(Me.proProgresso, "proProgresso")
        Me.proProgresso.Name = "proProgresso"
        Me.hlpProv.SetShowHelp(Me.proProgresso, CType(resources.GetObject("proProgresso.ShowHelp"), Boolean))
        '
        'labProgresso
        '
        resources.ApplyResources(Me.labProgresso, "labProgresso")
        Me.labProgresso.Name = "labProgresso"
        Me.hlpProv.SetShowHelp(Me.labProgresso, CType(resources.GetObject("labProgresso.ShowHelp"), Boolean))
        '
        'diaOpen
        '
        resources.ApplyResources(Me.diaOpen, "diaOpen")
        '
        'labAvvisoSimulato
        '
        resources.ApplyResources(Me.labAvvisoSimulato, "labAvvisoSimulato")
        Me.labAvvisoSimulato.Name = "labAvvisoSimulato"
        Me.hlpProv.SetShowHelp(Me.labAvvisoSimulato, CType(resources.GetObject("labAvvisoSimulato.ShowHelp"), Boolean))
        '
        'panTitolo
        '
        Me.panTitolo.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panTitolo.Controls.Add(Me.labJunk)
        Me.panTitolo.Controls.Add(Me.picIco)
        resources.ApplyResources(Me.panTitolo, "panTitolo")
        Me.panTitolo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.panTitolo.Name = "panTitolo"
        Me.hlpProv.SetShowHelp(Me.panTitolo, CType(resources.GetObject("panTitolo.ShowHelp"), Boolean))
        '
        'labJunk
        '
        resources.ApplyResources(Me.labJunk, "labJunk")
        Me.labJunk.BackColor = System.Drawing.Color.Transparent
        Me.labJunk.Name = "labJunk"
        Me.hlpProv.SetShowHelp(Me.labJunk, CType(resources.GetObject("labJunk.ShowHelp"), Boolean))
        '
        'picIco
        '
        Me.picIco.BackColor = System.Drawing.Color.Transparent
        Me.picIco.BackgroundImage = My.Resources.Resources.imps32
        resources.ApplyResources(Me.picIco, "picIco")
        Me.picIco.Name = "picIco"
        Me.hlpProv.SetShowHelp(Me.picIco, CType(resources.GetObject("picIco.ShowHelp"), Boolean))
        Me.picIco.TabStop = False
        '
        'buHelp
        '
        resources.ApplyResources(Me.buHelp, "buHelp")
        Me.buHelp.Name = "buHelp"
        Me.hlpProv.SetShowHelp(Me.buHelp, CType(resources.GetObject("buHelp.ShowHelp"), Boolean))
        Me.buHelp.UseVisualStyleBackColor = True
        '
        'buImportConfig
        '
        resources.ApplyResources(Me.buImportConfig, "buImportConfig")
        Me.buImportConfig.Name = "buImportConfig"
        Me.hlpProv.SetShowHelp(Me.buImportConfig, CType(resources.GetObject("buImportConfig.ShowHelp"), Boolean))
        Me.buImportConfig.UseVisualStyleBackColor = True
        '
        'frmImportNorma
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.buHelp)
        Me.Controls.Add(Me.labAvvisoSimulato)
        Me.Controls.Add(Me.panOri)
        Me.Controls.Add(Me.panPreview)
        Me.Controls.Add(Me.panProgresso)
        Me.Controls.Add(Me.panTitolo)
        Me.Controls.Add(Me.buOk)
        Me.Controls.Add(Me.buCancel)
        Me.hlpProv.SetHelpKeyword(Me, resources.GetString("$this.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.Name = "frmImportNorma"
        Me.hlpProv.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.panOri.ResumeLayout(False)
        Me.panOri.PerformLayout()
        Me.panPreview.ResumeLayout(False)
        Me.panPreview.PerformLayout()
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panProgresso.ResumeLayout(False)
        Me.panProgresso.PerformLayout()
        Me.panTitolo.ResumeLayout(False)
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents buOk As System.Windows.Forms.Button
    Protected WithEvents buCancel As System.Windows.Forms.Button
    Protected WithEvents panTitolo As System.Windows.Forms.Panel
    Protected WithEvents labJunk As System.Windows.Forms.Label
    Protected WithEvents picIco As System.Windows.Forms.PictureBox
    Friend WithEvents panOri As System.Windows.Forms.GroupBox
    Friend WithEvents panPreview As System.Windows.Forms.GroupBox
    Friend WithEvents panProgresso As System.Windows.Forms.GroupBox
    Friend WithEvents grdPreview As Jallavik.Framework.UI.ucDataListView
    Friend WithEvents labPreview As System.Windows.Forms.Label
    Friend WithEvents labFileError As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents buBrowse As System.Windows.Forms.Button
    Friend WithEvents buDetail As System.Windows.Forms.Button
    Friend WithEvents proProgresso As Jallavik.Framework.UI.ucCustomProgressBar
    Friend WithEvents labProgresso As System.Windows.Forms.Label
    Friend WithEvents diaOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cheSimulation As System.Windows.Forms.CheckBox
    Friend WithEvents labAvvisoSimulato As System.Windows.Forms.Label
    Protected WithEvents buHelp As System.Windows.Forms.Button
    Public WithEvents hlpProv As System.Windows.Forms.HelpProvider
    Friend WithEvents buImportConfig As System.Windows.Forms.Button
End Class
