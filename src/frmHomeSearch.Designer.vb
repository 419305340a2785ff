Imports System.ComponentModel


Imports Jallavik.Framework.UI.Docking


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHomeSearch
    Inherits DockContent

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHomeSearch))
        Me.barMain = New System.Windows.Forms.ToolStrip
        Me.sepMain001 = New System.Windows.Forms.ToolStripSeparator
        Me.tbrHomeSettings = New System.Windows.Forms.ToolStripButton
        Me.tbrPrintPreview = New System.Windows.Forms.ToolStripButton
        Me.tbrPrint = New System.Windows.Forms.ToolStripButton
        Me.tbrExport = New System.Windows.Forms.ToolStripButton
        Me.barFile = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStrumenti = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStrumentiHomeSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.webHome = New PlainBrowser.WebBrowser
        Me.timRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.hlpProv = New System.Windows.Forms.HelpProvider
        Me.barMain.SuspendLayout()
        Me.barFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'barMain
        '
        resources.ApplyResources(Me.barMain, "barMain")
        Me.hlpProv.SetHelpKeyword(Me.barMain, resources.GetString("barMain.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me.barMain, CType(resources.GetObject("barMain.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.hlpProv.SetHelpString(Me.barMain, resources.GetString("barMain.HelpString"))
        Me.barMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.barMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sepMain001, Me.tbrHomeSettings, Me.tbrPrintPreview, Me.tbrPrint, Me.tbrExport})
        Me.barMain.Name = "barMain"
        Me.hlpProv.SetShowHelp(Me.barMain, CType(resources.GetObject("barMain.ShowHelp"), Boolean))
        '
        'sepMain001
        '
        resources.ApplyResources(Me.sepMain001, "sepMain001")
        Me.sepMain001.Name = "sepMain001"
        '
        'tbrHomeSettings
        '
        resources.ApplyResources(Me.tbrHomeSettings, "tbrHomeSettings")
        Me.tbrHomeSettings.Image = My.Resources.Resources.tbrHomeSettings24
        Me.tbrHomeSettings.Name = "tbrHomeSettings"
        '
        'tbrPrintPreview
        '
        resources.ApplyResources(Me.tbrPrintPreview, "tbrPrintPreview")
        Me.tbrPrintPreview.Image = My.Resources.Resources.tbrPrintPreviews24
        Me.tbrPrintPreview.Name = "tbrPrintPreview"
        '
        'tbrPrint
        '
        resources.ApplyResources(Me.tbrPrint, "tbrPrint")
        Me.tbrPrint.Image = My.Resources.Resources.tbrPrints24
        Me.tbrPrint.Name = "tbrPrint"
        '
        'tbrExport
        '
        resources.ApplyResources(Me.tbrExport, "tbrExport")
        Me.tbrExport.Image = My.Resources.Resources.tbrExports24
        Me.tbrExport.Name = "tbrExport"
        '
        'barFile
        '
        resources.ApplyResources(Me.barFile, "barFile")
        Me.hlpProv.SetHelpKeyword(Me.barFile, resources.GetString("barFile.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me.barFile, CType(resources.GetObject("barFile.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.hlpProv.SetHelpString(Me.barFile, resources.GetString("barFile.HelpString"))
        Me.barFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuStrumenti})
        Me.barFile.Name = "barFile"
        Me.hlpProv.SetShowHelp(Me.barFile, CType(resources.GetObject("barFile.ShowHelp"), Boolean))
        '
        'mnuFile
        '
        resources.ApplyResources(Me.mnuFile, "mnuFile")
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExport, Me.mnuFilePrint, Me.mnuFilePrintPreview})
        Me.mnuFile.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.mnuFile.Name = "mnuFile"
        '
        'mnuFileExport
        '
        resources.ApplyResources(Me.mnuFileExport, "mnuFileExport")
        Me.mnuFileExport.Image = My.Resources.Resources.tbrExports16
        Me.mnuFileExport.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.mnuFileExport.MergeIndex = 6
        Me.mnuFileExport.Name = "mnuFileExport"
        '
        'mnuFilePrint
        '
        resources.ApplyResources(Me.mnuFilePrint, "mnuFilePrint")
        Me.mnuFilePrint.Image = My.Resources.Resources.tbrPrints16
        Me.mnuFilePrint.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.mnuFilePrint.MergeIndex = 6
        Me.mnuFilePrint.Name = "mnuFilePrint"
        '
        'mnuFilePrintPreview
        '
        resources.ApplyResources(Me.mnuFilePrintPreview, "mnuFilePrintPreview")
        Me.mnuFilePrintPreview.Image = My.Resources.Resources.tbrPrintPreviews16
        Me.mnuFilePrintPreview.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.mnuFilePrintPreview.MergeIndex = 6
        Me.mnuFilePrintPreview.Name = "mnuFilePrintPreview"
        '
        'mnuStrumenti
        '
        resources.ApplyResources(Me.mnuStrumenti, "mnuStrumenti")
        Me.mnuStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStrumentiHomeSettings})
        Me.mnuStrumenti.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.mnuStrumenti.Name = "mnuStrumenti"
        '
        'mnuStrumentiHomeSettings
        '
        resources.ApplyResources(Me.mnuStrumentiHomeSettings, "mnuStrumentiHomeSettings")
        Me.mnuStrumentiHomeSettings.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.mnuStrumentiHomeSettings.MergeIndex = 8
        Me.mnuStrumentiHomeSettings.Name = "mnuStrumentiHomeSettings"
        '
        'webHome
        '
        resources.ApplyResources(Me.webHome, "webHome")
        Me.hlpProv.SetHelpKeyword(Me.webHome, resources.GetString("webHome.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me.webHome, CType(resources.GetObject("webHome.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.hlpProv.SetHelpString(Me.webHome, resources.GetString("webHome.HelpString"))
        Me.webHome.IsWebBrowserContextMenuEnabled = False
        Me.webHome.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webHome.Name = "webHome"
        Me.hlpProv.SetShowHelp(Me.webHome, CType(resources.GetObject("webHome.ShowHelp"), Boolean))
        Me.webHome.WebBrowserShortcutsEnabled = False
        '
        'timRefresh
        '
        Me.timRefresh.Interval = 50
        '
        'hlpProv
        '
        resources.ApplyResources(Me.hlpProv, "hlpProv")
        '
        'frmHomeSearch
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.barMain)
        Me.Controls.Add(Me.barFile)
        Me.Controls.Add(Me.webHome)
        Me.hlpProv.SetHelpKeyword(Me, resources.GetString("$this.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.hlpProv.SetHelpString(Me, resources.GetString("$this.HelpString"))
        Me.Name = "frmHomeSearch"
        Me.hlpProv.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.TabText = "Ricerca testo"
        Me.barMain.ResumeLayout(False)
        Me.barMain.PerformLayout()
        Me.barFile.ResumeLayout(False)
        Me.barFile.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents barMain As ToolStrip
    Protected WithEvents sepMain001 As ToolStripSeparator
    Friend WithEvents tbrHomeSettings As ToolStripButton
    Protected WithEvents tbrPrintPreview As ToolStripButton
    Protected WithEvents tbrPrint As ToolStripButton
    Protected WithEvents tbrExport As ToolStripButton
    Protected WithEvents barFile As MenuStrip
    Protected WithEvents mnuFile As ToolStripMenuItem
    Protected WithEvents mnuFileExport As ToolStripMenuItem
    Protected WithEvents mnuFilePrint As ToolStripMenuItem
    Protected WithEvents mnuFilePrintPreview As ToolStripMenuItem
    Friend WithEvents mnuStrumenti As ToolStripMenuItem
    Friend WithEvents mnuStrumentiHomeSettings As ToolStripMenuItem
    Friend WithEvents webHome As PlainBrowser.WebBrowser
    Friend WithEvents timRefresh As Timer
    Public WithEvents hlpProv As HelpProvider
End Class
