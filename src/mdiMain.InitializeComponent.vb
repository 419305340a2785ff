Imports Jallavik.Framework
Imports System.Threading
Imports System.ComponentModel
Imports Jallavik.DataObjects
Imports Jallavik.Macchine.Core
Imports Jallavik.Macchine.UIControls
Imports Jallavik.Framework.UI
Imports Jallavik.Macchine.Reports

Partial Public Class mdiMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    '*** Questa istruzione è richiesta dalla Progettazione Windows Form
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiMain))
        Dim DockPanelSkin1 As Jallavik.Framework.UI.Docking.DockPanelSkin = New Jallavik.Framework.UI.Docking.DockPanelSkin
        Dim AutoHideStripSkin1 As Jallavik.Framework.UI.Docking.AutoHideStripSkin = New Jallavik.Framework.UI.Docking.AutoHideStripSkin
        Dim DockPanelGradient1 As Jallavik.Framework.UI.Docking.DockPanelGradient = New Jallavik.Framework.UI.Docking.DockPanelGradient
        Dim TabGradient1 As Jallavik.Framework.UI.Docking.TabGradient = New Jallavik.Framework.UI.Docking.TabGradient
        Dim DockPaneStripSkin1 As Jallavik.Framework.UI.Docking.DockPaneStripSkin = New Jallavik.Framework.UI.Docking.DockPaneStripSkin
        Dim DockPaneStripGradient1 As Jallavik.Framework.UI.Docking.DockPaneStripGradient = New Jallavik.Framework.UI.Docking.DockPaneStripGradient
        Dim TabGradient2 As Jallavik.Framework.UI.Docking.TabGradient = New Jallavik.Framework.UI.Docking.TabGradient
        Dim DockPanelGradient2 As Jallavik.Framework.UI.Docking.DockPanelGradient = New Jallavik.Framework.UI.Docking.DockPanelGradient
        Dim TabGradient3 As Jallavik.Framework.UI.Docking.TabGradient = New Jallavik.Framework.UI.Docking.TabGradient
        Dim DockPaneStripToolWindowGradient1 As Jallavik.Framework.UI.Docking.DockPaneStripToolWindowGradient = New Jallavik.Framework.UI.Docking.DockPaneStripToolWindowGradient
        Dim TabGradient4 As Jallavik.Framework.UI.Docking.TabGradient = New Jallavik.Framework.UI.Docking.TabGradient
        Dim TabGradient5 As Jallavik.Framework.UI.Docking.TabGradient = New Jallavik.Framework.UI.Docking.TabGradient
        Dim DockPanelGradient3 As Jallavik.Framework.UI.Docking.DockPanelGradient = New Jallavik.Framework.UI.Docking.DockPanelGradient
        Dim TabGradient6 As Jallavik.Framework.UI.Docking.TabGradient = New Jallavik.Framework.UI.Docking.TabGradient
        Dim TabGradient7 As Jallavik.Framework.UI.Docking.TabGradient = New Jallavik.Framework.UI.Docking.TabGradient
        Me.barMenu = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileManage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep01 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileSaveAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep02 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFilePrintSetup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep03 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileBackupDB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRestoreDB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep04 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExportCEM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExportMacchina = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExportNorma = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExportCollection = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportCEM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportMacchina = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportNorma = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileImportCollection = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileTestImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep05 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditSep01 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditSep02 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditSep03 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewToolBar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewStatusBar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSep04 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewArchivio = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewNormativa = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewCheckList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewFileSharing = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSep01 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewHome = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewReload = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSep02 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewTheme = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewThemeDefault = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSep03 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewThemeEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLocale = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewLocaleITA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewLocaleENG = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStrumenti = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManNorme = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManCheckList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManPericoli = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManCartelli = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManSezioni = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManUtenti = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolSep00 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolProSocieta = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolCnnOption = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManModelli = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolManFileSharing = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolDebug = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolSep01 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolManReport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolEvents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowDefaultLayout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowLastSession = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindowCloseAll = New System.Windows.Forms.ToolStripMenuItem
        Me.txtSearch = New System.Windows.Forms.ToolStripTextBox
        Me.mnuSearchOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSearchAll = New System.Windows.Forms.ToolStripMenuItem
        Me.sepSearch = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpPDF = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSep02 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCheckUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFolderUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDelUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDisableUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSep00 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpTopic01 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpTopic02 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpTopic06 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpTopic03 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpTopic04 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpTopic05 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpTopic07 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSep01 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpSegnalazioni = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.barMain = New System.Windows.Forms.ToolStrip
        Me.buNew = New System.Windows.Forms.ToolStripSplitButton
        Me.mnuNewMacchina = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewProgetto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewAzienda = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewSep01 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuNewNorma = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewCheckList = New System.Windows.Forms.ToolStripMenuItem
        Me.buManage = New System.Windows.Forms.ToolStripButton
        Me.buHome = New System.Windows.Forms.ToolStripButton
        Me.barMainSep00 = New System.Windows.Forms.ToolStripSeparator
        Me.buSaveAll = New System.Windows.Forms.ToolStripButton
        Me.barMainSep01 = New System.Windows.Forms.ToolStripSeparator
        Me.buUndo = New System.Windows.Forms.ToolStripButton
        Me.buRedo = New System.Windows.Forms.ToolStripButton
        Me.barMainSep02 = New System.Windows.Forms.ToolStripSeparator
        Me.buCut = New System.Windows.Forms.ToolStripButton
        Me.buCopy = New System.Windows.Forms.ToolStripButton
        Me.buPaste = New System.Windows.Forms.ToolStripButton
        Me.barMainSep03 = New System.Windows.Forms.ToolStripSeparator
        Me.buDelete = New System.Windows.Forms.ToolStripButton
        Me.buProperties = New System.Windows.Forms.ToolStripButton
        Me.buBuy = New System.Windows.Forms.ToolStripButton
        Me.barStatus = New System.Windows.Forms.StatusStrip
        Me.panInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.panProText = New System.Windows.Forms.ToolStripStatusLabel
        Me.panProBar = New System.Windows.Forms.ToolStripProgressBar
        Me.panDirettiva = New System.Windows.Forms.ToolStripStatusLabel
        Me.panUtente = New System.Windows.Forms.ToolStripDropDownButton
        Me.mnuUserRelogin = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUserProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.panDatabase = New System.Windows.Forms.ToolStripStatusLabel
        Me.buLocale = New System.Windows.Forms.ToolStripDropDownButton
        Me.mnuLocaleITA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLocaleENG = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DockPanel = New Jallavik.Framework.UI.Docking.DockPanel
        Me.comOpenDB = New System.Windows.Forms.OpenFileDialog
        Me.comSaveDB = New System.Windows.Forms.SaveFileDialog
        Me.diaSetup = New System.Windows.Forms.PageSetupDialog
        Me.hlpProv = New System.Windows.Forms.HelpProvider
        Me.timUpd = New System.Windows.Forms.Timer(Me.components)
        Me.barMenu.SuspendLayout()
        Me.barMain.SuspendLayout()
        Me.barStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'barMenu
        '
        Me.hlpProv.SetHelpKeyword(Me.barMenu, resources.GetString("barMenu.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me.barMenu, CType(resources.GetObject("barMenu.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.barMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuStrumenti, Me.mnuWindow, Me.txtSearch, Me.mnuSearchOptions, Me.mnuHelp})
        resources.ApplyResources(Me.barMenu, "barMenu")
        Me.barMenu.MdiWindowListItem = Me.mnuWindow
        Me.barMenu.Name = "barMenu"
        Me.hlpProv.SetShowHelp(Me.barMenu, CType(resources.GetObject("barMenu.ShowHelp"), Boolean))
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileManage, Me.mnuFileSep01, Me.mnuFileSaveAll, Me.mnuFileSep02, Me.mnuFilePrintSetup, Me.mnuFileSep03, Me.mnuFileBackupDB, Me.mnuFileRestoreDB, Me.mnuFileSep04, Me.mnuFileExportCEM, Me.mnuFileImportCEM, Me.mnuFileTestImport, Me.mnuFileSep05, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        resources.ApplyResources(Me.mnuFile, "mnuFile")
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Image = My.Resources.Resources.tbrNewWizards16
        resources.ApplyResources(Me.mnuFileNew, "mnuFileNew")
        Me.mnuFileNew.Name = "mnuFileNew"
        '
        'mnuFileManage
        '
        Me.mnuFileManage.Image = My.Resources.Resources.tbrManages16
        resources.ApplyResources(Me.mnuFileManage, "mnuFileManage")
        Me.mnuFileManage.Name = "mnuFileManage"
        '
        'mnuFileSep01
        '
        Me.mnuFileSep01.Name = "mnuFileSep01"
        resources.ApplyResources(Me.mnuFileSep01, "mnuFileSep01")
        '
        'mnuFileSaveAll
        '
        Me.mnuFileSaveAll.Image = My.Resources.Resources.tbrSaveAlls16
        Me.mnuFileSaveAll.Name = "mnuFileSaveAll"
        resources.ApplyResources(Me.mnuFileSaveAll, "mnuFileSaveAll")
        '
        'mnuFileSep02
        '
        Me.mnuFileSep02.Name = "mnuFileSep02"
        resources.ApplyResources(Me.mnuFileSep02, "mnuFileSep02")
        '
        'mnuFilePrintSetup
        '
        Me.mnuFilePrintSetup.Image = My.Resources.Resources.mnuFilePrintSetups16
        Me.mnuFilePrintSetup.Name = "mnuFilePrintSetup"
        resources.ApplyResources(Me.mnuFilePrintSetup, "mnuFilePrintSetup")
        '
        'mnuFileSep03
        '
        Me.mnuFileSep03.Name = "mnuFileSep03"
        resources.ApplyResources(Me.mnuFileSep03, "mnuFileSep03")
        '
        'mnuFileBackupDB
        '
        Me.mnuFileBackupDB.Image = My.Resources.Resources.mnuFileBackupDBs16
        Me.mnuFileBackupDB.Name = "mnuFileBackupDB"
        resources.ApplyResources(Me.mnuFileBackupDB, "mnuFileBackupDB")
        '
        'mnuFileRestoreDB
        '
        Me.mnuFileRestoreDB.Image = My.Resources.Resources.mnuFileRestoreDBs16
        Me.mnuFileRestoreDB.Name = "mnuFileRestoreDB"
        resources.ApplyResources(Me.mnuFileRestoreDB, "mnuFileRestoreDB")
        '
        'mnuFileSep04
        '
        Me.mnuFileSep04.Name = "mnuFileSep04"
        resources.ApplyResources(Me.mnuFileSep04, "mnuFileSep04")
        '
        'mnuFileExportCEM
        '
        Me.mnuFileExportCEM.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExportMacchina, Me.mnuFileExportNorma, Me.mnuFileSep11, Me.mnuFileExportCollection})
        Me.mnuFileExportCEM.Name = "mnuFileExportCEM"
        resources.ApplyResources(Me.mnuFileExportCEM, "mnuFileExportCEM")
        '
        'mnuFileExportMacchina
        '
        Me.mnuFileExportMacchina.Name = "mnuFileExportMacchina"
        resources.ApplyResources(Me.mnuFileExportMacchina, "mnuFileExportMacchina")
        '
        'mnuFileExportNorma
        '
        Me.mnuFileExportNorma.Name = "mnuFileExportNorma"
        resources.ApplyResources(Me.mnuFileExportNorma, "mnuFileExportNorma")
        '
        'mnuFileSep11
        '
        Me.mnuFileSep11.Name = "mnuFileSep11"
        resources.ApplyResources(Me.mnuFileSep11, "mnuFileSep11")
        '
        'mnuFileExportCollection
        '
        Me.mnuFileExportCollection.Name = "mnuFileExportCollection"
        resources.ApplyResources(Me.mnuFileExportCollection, "mnuFileExportCollection")
        '
        'mnuFileImportCEM
        '
        Me.mnuFileImportCEM.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileImportMacchina, Me.mnuFileImportNorma, Me.mnuFileSep12, Me.mnuFileImportCollection})
        Me.mnuFileImportCEM.Name = "mnuFileImportCEM"
        resources.ApplyResources(Me.mnuFileImportCEM, "mnuFileImportCEM")
        '
        'mnuFileImportMacchina
        '
        Me.mnuFileImportMacchina.Name = "mnuFileImportMacchina"
        resources.ApplyResources(Me.mnuFileImportMacchina, "mnuFileImportMacchina")
        '
        'mnuFileImportNorma
        '
        Me.mnuFileImportNorma.Name = "mnuFileImportNorma"
        resources.ApplyResources(Me.mnuFileImportNorma, "mnuFileImportNorma")
        '
        'mnuFileSep12
        '
        Me.mnuFileSep12.Name = "mnuFileSep12"
        resources.ApplyResources(Me.mnuFileSep12, "mnuFileSep12")
        '
        'mnuFileImportCollection
        '
        Me.mnuFileImportCollection.Name = "mnuFileImportCollection"
        resources.ApplyResources(Me.mnuFileImportCollection, "mnuFileImportCollection")
        '
        'mnuFileTestImport
        '
        Me.mnuFileTestImport.Name = "mnuFileTestImport"
        resources.ApplyResources(Me.mnuFileTestImport, "mnuFileTestImport")
        '
        'mnuFileSep05
        '
        Me.mnuFileSep05.Name = "mnuFileSep05"
        resources.ApplyResources(Me.mnuFileSep05, "mnuFileSep05")
        '
        'mnuFileExit
        '
        Me.mnuFileExit.MergeIndex = 1
        Me.mnuFileExit.Name = "mnuFileExit"
        resources.ApplyResources(Me.mnuFileExit, "mnuFileExit")
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuRedo, Me.mnuEditSep01, Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuEditSep02, Me.mnuDel, Me.mnuSelectAll, Me.mnuEditSep03, Me.mnuProperties})
        Me.mnuEdit.Name = "mnuEdit"
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        '
        'mnuUndo
        '
        Me.mnuUndo.Image = My.Resources.Resources.tbrUndos16
        resources.ApplyResources(Me.mnuUndo, "mnuUndo")
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.Tag = "0"
        '
        'mnuRedo
        '
        Me.mnuRedo.Image = My.Resources.Resources.tbrRedos16
        resources.ApplyResources(Me.mnuRedo, "mnuRedo")
        Me.mnuRedo.Name = "mnuRedo"
        Me.mnuRedo.Tag = "1"
        '
        'mnuEditSep01
        '
        Me.mnuEditSep01.Name = "mnuEditSep01"
        resources.ApplyResources(Me.mnuEditSep01, "mnuEditSep01")
        Me.mnuEditSep01.Tag = "2"
        '
        'mnuCut
        '
        Me.mnuCut.Image = My.Resources.Resources.tbrCuts16
        resources.ApplyResources(Me.mnuCut, "mnuCut")
        Me.mnuCut.Name = "mnuCut"
        Me.mnuCut.Tag = "3"
        '
        'mnuCopy
        '
        Me.mnuCopy.Image = My.Resources.Resources.tbrCopys16
        resources.ApplyResources(Me.mnuCopy, "mnuCopy")
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Tag = "4"
        '
        'mnuPaste
        '
        Me.mnuPaste.Image = My.Resources.Resources.tbrPastes16
        resources.ApplyResources(Me.mnuPaste, "mnuPaste")
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.Tag = "5"
        '
        'mnuEditSep02
        '
        Me.mnuEditSep02.Name = "mnuEditSep02"
        resources.ApplyResources(Me.mnuEditSep02, "mnuEditSep02")
        Me.mnuEditSep02.Tag = "6"
        '
        'mnuDel
        '
        Me.mnuDel.Image = My.Resources.Resources.tbrDels16
        Me.mnuDel.Name = "mnuDel"
        resources.ApplyResources(Me.mnuDel, "mnuDel")
        Me.mnuDel.Tag = "7"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        resources.ApplyResources(Me.mnuSelectAll, "mnuSelectAll")
        Me.mnuSelectAll.Tag = "8"
        '
        'mnuEditSep03
        '
        Me.mnuEditSep03.Name = "mnuEditSep03"
        resources.ApplyResources(Me.mnuEditSep03, "mnuEditSep03")
        Me.mnuEditSep03.Tag = "9"
        '
        'mnuProperties
        '
        Me.mnuProperties.Image = My.Resources.Resources.tbrPros16
        Me.mnuProperties.Name = "mnuProperties"
        resources.ApplyResources(Me.mnuProperties, "mnuProperties")
        Me.mnuProperties.Tag = "10"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewToolBar, Me.mnuViewStatusBar, Me.mnuViewSep04, Me.mnuViewArchivio, Me.mnuViewNormativa, Me.mnuViewCheckList, Me.mnuViewFileSharing, Me.mnuViewSep01, Me.mnuViewHome, Me.mnuViewReload, Me.mnuViewSep02, Me.mnuViewTheme, Me.mnuLocale})
        Me.mnuView.Name = "mnuView"
        resources.ApplyResources(Me.mnuView, "mnuView")
        '
        'mnuViewToolBar
        '
        Me.mnuViewToolBar.Checked = True
        Me.mnuViewToolBar.CheckOnClick = True
        Me.mnuViewToolBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewToolBar.Name = "mnuViewToolBar"
        resources.ApplyResources(Me.mnuViewToolBar, "mnuViewToolBar")
        '
        'mnuViewStatusBar
        '
        Me.mnuViewStatusBar.Checked = True
        Me.mnuViewStatusBar.CheckOnClick = True
        Me.mnuViewStatusBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewStatusBar.Name = "mnuViewStatusBar"
        resources.ApplyResources(Me.mnuViewStatusBar, "mnuViewStatusBar")
        '
        'mnuViewSep04
        '
        Me.mnuViewSep04.Name = "mnuViewSep04"
        resources.ApplyResources(Me.mnuViewSep04, "mnuViewSep04")
        '
        'mnuViewArchivio
        '
        Me.mnuViewArchivio.Checked = True
        Me.mnuViewArchivio.CheckOnClick = True
        Me.mnuViewArchivio.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewArchivio.Name = "mnuViewArchivio"
        resources.ApplyResources(Me.mnuViewArchivio, "mnuViewArchivio")
        '
        'mnuViewNormativa
        '
        Me.mnuViewNormativa.Checked = True
        Me.mnuViewNormativa.CheckOnClick = True
        Me.mnuViewNormativa.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewNormativa.Name = "mnuViewNormativa"
        resources.ApplyResources(Me.mnuViewNormativa, "mnuViewNormativa")
        '
        'mnuViewCheckList
        '
        Me.mnuViewCheckList.Checked = True
        Me.mnuViewCheckList.CheckOnClick = True
        Me.mnuViewCheckList.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewCheckList.Name = "mnuViewCheckList"
        resources.ApplyResources(Me.mnuViewCheckList, "mnuViewCheckList")
        '
        'mnuViewFileSharing
        '
        Me.mnuViewFileSharing.CheckOnClick = True
        Me.mnuViewFileSharing.Name = "mnuViewFileSharing"
        resources.ApplyResources(Me.mnuViewFileSharing, "mnuViewFileSharing")
        '
        'mnuViewSep01
        '
        Me.mnuViewSep01.Name = "mnuViewSep01"
        resources.ApplyResources(Me.mnuViewSep01, "mnuViewSep01")
        '
        'mnuViewHome
        '
        Me.mnuViewHome.Image = My.Resources.Resources.tbrHomes16
        Me.mnuViewHome.Name = "mnuViewHome"
        resources.ApplyResources(Me.mnuViewHome, "mnuViewHome")
        '
        'mnuViewReload
        '
        Me.mnuViewReload.Image = My.Resources.Resources.tbrRefreshs16
        Me.mnuViewReload.Name = "mnuViewReload"
        resources.ApplyResources(Me.mnuViewReload, "mnuViewReload")
        '
        'mnuViewSep02
        '
        Me.mnuViewSep02.Name = "mnuViewSep02"
        resources.ApplyResources(Me.mnuViewSep02, "mnuViewSep02")
        '
        'mnuViewTheme
        '
        Me.mnuViewTheme.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewThemeDefault, Me.mnuViewSep03, Me.mnuViewThemeEditor})
        Me.mnuViewTheme.Name = "mnuViewTheme"
        resources.ApplyResources(Me.mnuViewTheme, "mnuViewTheme")
        '
        'mnuViewThemeDefault
        '
        Me.mnuViewThemeDefault.Name = "mnuViewThemeDefault"
        resources.ApplyResources(Me.mnuViewThemeDefault, "mnuViewThemeDefault")
        Me.mnuViewThemeDefault.Tag = "Redmond2007"
        '
        'mnuViewSep03
        '
        Me.mnuViewSep03.Name = "mnuViewSep03"
        resources.ApplyResources(Me.mnuViewSep03, "mnuViewSep03")
        '
        'mnuViewThemeEditor
        '
        Me.mnuViewThemeEditor.Image = My.Resources.Resources.palettes16
        Me.mnuViewThemeEditor.Name = "mnuViewThemeEditor"
        resources.ApplyResources(Me.mnuViewThemeEditor, "mnuViewThemeEditor")
        '
        'mnuLocale
        '
        Me.mnuLocale.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewLocaleITA, Me.mnuViewLocaleENG})
        Me.mnuLocale.Name = "mnuLocale"
        resources.ApplyResources(Me.mnuLocale, "mnuLocale")
        '
        'mnuViewLocaleITA
        '
        Me.mnuViewLocaleITA.Image = My.Resources.Resources.mnuLocaleITs16
        Me.mnuViewLocaleITA.Name = "mnuViewLocaleITA"
        resources.ApplyResources(Me.mnuViewLocaleITA, "mnuViewLocaleITA")
        '
        'mnuViewLocaleENG
        '
        Me.mnuViewLocaleENG.Image = My.Resources.Resources.mnuLocaleENs16
        Me.mnuViewLocaleENG.Name = "mnuViewLocaleENG"
        resources.ApplyResources(Me.mnuViewLocaleENG, "mnuViewLocaleENG")
        '
        'mnuStrumenti
        '
        Me.mnuStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolManNorme, Me.mnuToolManCheckList, Me.mnuToolManPericoli, Me.mnuToolManCartelli, Me.mnuToolManSezioni, Me.mnuToolManUtenti, Me.mnuToolSep00, Me.mnuToolProSocieta, Me.mnuToolCnnOption, Me.mnuToolManModelli, Me.mnuToolManFileSharing, Me.mnuToolDebug, Me.mnuToolSep01, Me.mnuToolManReport, Me.mnuToolEvents})
        Me.mnuStrumenti.Name = "mnuStrumenti"
        resources.ApplyResources(Me.mnuStrumenti, "mnuStrumenti")
        '
        'mnuToolManNorme
        '
        Me.mnuToolManNorme.Image = My.Resources.Resources.tbrNormes16
        Me.mnuToolManNorme.Name = "mnuToolManNorme"
        resources.ApplyResources(Me.mnuToolManNorme, "mnuToolManNorme")
        '
        'mnuToolManCheckList
        '
        Me.mnuToolManCheckList.Image = My.Resources.Resources.mnuToolCheckLists16
        Me.mnuToolManCheckList.Name = "mnuToolManCheckList"
        resources.ApplyResources(Me.mnuToolManCheckList, "mnuToolManCheckList")
        '
        'mnuToolManPericoli
        '
        Me.mnuToolManPericoli.Image = My.Resources.Resources.tbrManPericolis16
        Me.mnuToolManPericoli.Name = "mnuToolManPericoli"
        resources.ApplyResources(Me.mnuToolManPericoli, "mnuToolManPericoli")
        '
        'mnuToolManCartelli
        '
        Me.mnuToolManCartelli.Image = My.Resources.Resources.tbrManSegnaletica16
        Me.mnuToolManCartelli.Name = "mnuToolManCartelli"
        resources.ApplyResources(Me.mnuToolManCartelli, "mnuToolManCartelli")
        '
        'mnuToolManSezioni
        '
        Me.mnuToolManSezioni.Image = My.Resources.Resources.tbrManSezionis16
        Me.mnuToolManSezioni.Name = "mnuToolManSezioni"
        resources.ApplyResources(Me.mnuToolManSezioni, "mnuToolManSezioni")
        '
        'mnuToolManUtenti
        '
        Me.mnuToolManUtenti.Image = My.Resources.Resources.tbrManUtentis16
        Me.mnuToolManUtenti.Name = "mnuToolManUtenti"
        resources.ApplyResources(Me.mnuToolManUtenti, "mnuToolManUtenti")
        '
        'mnuToolSep00
        '
        Me.mnuToolSep00.Name = "mnuToolSep00"
        resources.ApplyResources(Me.mnuToolSep00, "mnuToolSep00")
        '
        'mnuToolProSocieta
        '
        Me.mnuToolProSocieta.Image = My.Resources.Resources.tbrSocietas16
        Me.mnuToolProSocieta.Name = "mnuToolProSocieta"
        resources.ApplyResources(Me.mnuToolProSocieta, "mnuToolProSocieta")
        '
        'mnuToolCnnOption
        '
        Me.mnuToolCnnOption.Image = My.Resources.Resources.mnuToolCnnOptionss16
        Me.mnuToolCnnOption.Name = "mnuToolCnnOption"
        resources.ApplyResources(Me.mnuToolCnnOption, "mnuToolCnnOption")
        '
        'mnuToolManModelli
        '
        Me.mnuToolManModelli.Image = My.Resources.Resources.TextModels16
        Me.mnuToolManModelli.Name = "mnuToolManModelli"
        resources.ApplyResources(Me.mnuToolManModelli, "mnuToolManModelli")
        '
        'mnuToolManFileSharing
        '
        Me.mnuToolManFileSharing.Image = My.Resources.Resources.FileSharings16
        Me.mnuToolManFileSharing.Name = "mnuToolManFileSharing"
        resources.ApplyResources(Me.mnuToolManFileSharing, "mnuToolManFileSharing")
        '
        'mnuToolDebug
        '
        Me.mnuToolDebug.Image = My.Resources.Resources.tbrBugs16
        Me.mnuToolDebug.Name = "mnuToolDebug"
        resources.ApplyResources(Me.mnuToolDebug, "mnuToolDebug")
        '
        'mnuToolSep01
        '
        Me.mnuToolSep01.Name = "mnuToolSep01"
        resources.ApplyResources(Me.mnuToolSep01, "mnuToolSep01")
        '
        'mnuToolManReport
        '
        Me.mnuToolManReport.Name = "mnuToolManReport"
        resources.ApplyResources(Me.mnuToolManReport, "mnuToolManReport")
        '
        'mnuToolEvents
        '
        Me.mnuToolEvents.Name = "mnuToolEvents"
        resources.ApplyResources(Me.mnuToolEvents, "mnuToolEvents")
        '
        'mnuWindow
        '
        Me.mnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWindowDefaultLayout, Me.mnuWindowLastSession, Me.mnuWindowCloseAll})
        Me.mnuWindow.Name = "mnuWindow"
        resources.ApplyResources(Me.mnuWindow, "mnuWindow")
        '
        'mnuWindowDefaultLayout
        '
        Me.mnuWindowDefaultLayout.Name = "mnuWindowDefaultLayout"
        resources.ApplyResources(Me.mnuWindowDefaultLayout, "mnuWindowDefaultLayout")
        '
        'mnuWindowLastSession
        '
        Me.mnuWindowLastSession.Name = "mnuWindowLastSession"
        resources.ApplyResources(Me.mnuWindowLastSession, "mnuWindowLastSession")
        '
        'mnuWindowCloseAll
        '
        Me.mnuWindowCloseAll.Name = "mnuWindowCloseAll"
        resources.ApplyResources(Me.mnuWindowCloseAll, "mnuWindowCloseAll")
        '
        'txtSearch
        '
        Me.txtSearch.AcceptsReturn = True
        Me.txtSearch.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearch.Margin = New System.Windows.Forms.Padding(2, 0, 10, 0)
        resources.ApplyResources(Me.txtSearch, "txtSearch")
        Me.txtSearch.Name = "txtSearch"
        '
        'mnuSearchOptions
        '
        Me.mnuSearchOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.mnuSearchOptions, "mnuSearchOptions")
        Me.mnuSearchOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSearchAll, Me.sepSearch})
        Me.mnuSearchOptions.Image = My.Resources.Resources.mnuSearchs16
        Me.mnuSearchOptions.Name = "mnuSearchOptions"
        '
        'mnuSearchAll
        '
        Me.mnuSearchAll.Checked = True
        Me.mnuSearchAll.CheckOnClick = True
        Me.mnuSearchAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuSearchAll.Name = "mnuSearchAll"
        resources.ApplyResources(Me.mnuSearchAll, "mnuSearchAll")
        '
        'sepSearch
        '
        Me.sepSearch.Name = "sepSearch"
        resources.ApplyResources(Me.sepSearch, "sepSearch")
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuHelpIndex, Me.mnuHelpSearch, Me.mnuHelpPDF, Me.mnuHelpSep02, Me.mnuCheckUpdate, Me.mnuFolderUpdate, Me.mnuDelUpdate, Me.mnuDisableUpdate, Me.mnuHelpSep00, Me.mnuHelpTopic01, Me.mnuHelpTopic02, Me.mnuHelpTopic06, Me.mnuHelpTopic03, Me.mnuHelpTopic04, Me.mnuHelpTopic05, Me.mnuHelpTopic07, Me.mnuHelpSep01, Me.mnuHelpSegnalazioni, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        resources.ApplyResources(Me.mnuHelp, "mnuHelp")
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Image = My.Resources.Resources.tbrHelps16
        Me.mnuHelpContents.Name = "mnuHelpContents"
        resources.ApplyResources(Me.mnuHelpContents, "mnuHelpContents")
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Image = My.Resources.Resources.mnuHelpIndexs16
        resources.ApplyResources(Me.mnuHelpIndex, "mnuHelpIndex")
        Me.mnuHelpIndex.Name = "mnuHelpIndex"
        '
        'mnuHelpSearch
        '
        Me.mnuHelpSearch.Image = My.Resources.Resources.mnuHelpSearchs16
        resources.ApplyResources(Me.mnuHelpSearch, "mnuHelpSearch")
        Me.mnuHelpSearch.Name = "mnuHelpSearch"
        '
        'mnuHelpPDF
        '
        Me.mnuHelpPDF.Image = My.Resources.Resources.tbrPDF
        Me.mnuHelpPDF.Name = "mnuHelpPDF"
        resources.ApplyResources(Me.mnuHelpPDF, "mnuHelpPDF")
        '
        'mnuHelpSep02
        '
        Me.mnuHelpSep02.Name = "mnuHelpSep02"
        resources.ApplyResources(Me.mnuHelpSep02, "mnuHelpSep02")
        '
        'mnuCheckUpdate
        '
        Me.mnuCheckUpdate.Image = My.Resources.Resources.tbrCheckUpdates16
        Me.mnuCheckUpdate.Name = "mnuCheckUpdate"
        resources.ApplyResources(Me.mnuCheckUpdate, "mnuCheckUpdate")
        '
        'mnuFolderUpdate
        '
        Me.mnuFolderUpdate.Image = My.Resources.Resources.mnuFolderUpdates16
        Me.mnuFolderUpdate.Name = "mnuFolderUpdate"
        resources.ApplyResources(Me.mnuFolderUpdate, "mnuFolderUpdate")
        '
        'mnuDelUpdate
        '
        Me.mnuDelUpdate.Name = "mnuDelUpdate"
        resources.ApplyResources(Me.mnuDelUpdate, "mnuDelUpdate")
        '
        'mnuDisableUpdate
        '
        Me.mnuDisableUpdate.Name = "mnuDisableUpdate"
        resources.ApplyResources(Me.mnuDisableUpdate, "mnuDisableUpdate")
        '
        'mnuHelpSep00
        '
        Me.mnuHelpSep00.Name = "mnuHelpSep00"
        resources.ApplyResources(Me.mnuHelpSep00, "mnuHelpSep00")
        '
        'mnuHelpTopic01
        '
        Me.mnuHelpTopic01.Image = My.Resources.Resources.tbrHelpTopics16
        Me.mnuHelpTopic01.Name = "mnuHelpTopic01"
        resources.ApplyResources(Me.mnuHelpTopic01, "mnuHelpTopic01")
        Me.mnuHelpTopic01.Tag = "cem4_Funzionalita_del_software.htm"
        '
        'mnuHelpTopic02
        '
        Me.mnuHelpTopic02.Image = My.Resources.Resources.tbrHelpTopics16
        Me.mnuHelpTopic02.Name = "mnuHelpTopic02"
        resources.ApplyResources(Me.mnuHelpTopic02, "mnuHelpTopic02")
        Me.mnuHelpTopic02.Tag = "cem4_Introduzione_Novita.htm"
        '
        'mnuHelpTopic06
        '
        Me.mnuHelpTopic06.Image = My.Resources.Resources.tbrHelpTopics16
        Me.mnuHelpTopic06.Name = "mnuHelpTopic06"
        resources.ApplyResources(Me.mnuHelpTopic06, "mnuHelpTopic06")
        Me.mnuHelpTopic06.Tag = "cem4_Installazione_Autoupdate.htm"
        '
        'mnuHelpTopic03
        '
        Me.mnuHelpTopic03.Image = My.Resources.Resources.tbrHelpTopics16
        Me.mnuHelpTopic03.Name = "mnuHelpTopic03"
        resources.ApplyResources(Me.mnuHelpTopic03, "mnuHelpTopic03")
        Me.mnuHelpTopic03.Tag = "cem4_Rapida.htm"
        '
        'mnuHelpTopic04
        '
        Me.mnuHelpTopic04.Image = My.Resources.Resources.tbrHelpTopics16
        Me.mnuHelpTopic04.Name = "mnuHelpTopic04"
        resources.ApplyResources(Me.mnuHelpTopic04, "mnuHelpTopic04")
        Me.mnuHelpTopic04.Tag = "cem4_Rapida_GUI.htm"
        '
        'mnuHelpTopic05
        '
        Me.mnuHelpTopic05.Image = My.Resources.Resources.tbrHelpTopics16
        Me.mnuHelpTopic05.Name = "mnuHelpTopic05"
        resources.ApplyResources(Me.mnuHelpTopic05, "mnuHelpTopic05")
        Me.mnuHelpTopic05.Tag = "cem4_Rapida_Wizard.htm"
        '
        'mnuHelpTopic07
        '
        Me.mnuHelpTopic07.Image = My.Resources.Resources.tbrHelpTopics16
        Me.mnuHelpTopic07.Name = "mnuHelpTopic07"
        resources.ApplyResources(Me.mnuHelpTopic07, "mnuHelpTopic07")
        Me.mnuHelpTopic07.Tag = "cem4_Rapida_Utenti.htm"
        '
        'mnuHelpSep01
        '
        Me.mnuHelpSep01.Name = "mnuHelpSep01"
        resources.ApplyResources(Me.mnuHelpSep01, "mnuHelpSep01")
        '
        'mnuHelpSegnalazioni
        '
        Me.mnuHelpSegnalazioni.Image = My.Resources.Resources.mnuHelpSuggerimenti
        Me.mnuHelpSegnalazioni.Name = "mnuHelpSegnalazioni"
        resources.ApplyResources(Me.mnuHelpSegnalazioni, "mnuHelpSegnalazioni")
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Image = My.Resources.Resources.CEM4v4s16
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        resources.ApplyResources(Me.mnuHelpAbout, "mnuHelpAbout")
        '
        'barMain
        '
        Me.hlpProv.SetHelpKeyword(Me.barMain, resources.GetString("barMain.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me.barMain, CType(resources.GetObject("barMain.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.barMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.barMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.buNew, Me.buManage, Me.buHome, Me.barMainSep00, Me.buSaveAll, Me.barMainSep01, Me.buUndo, Me.buRedo, Me.barMainSep02, Me.buCut, Me.buCopy, Me.buPaste, Me.barMainSep03, Me.buDelete, Me.buProperties, Me.buBuy})
        resources.ApplyResources(Me.barMain, "barMain")
        Me.barMain.Name = "barMain"
        Me.hlpProv.SetShowHelp(Me.barMain, CType(resources.GetObject("barMain.ShowHelp"), Boolean))
        '
        'buNew
        '
        Me.buNew.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewMacchina, Me.mnuNewProgetto, Me.mnuNewAzienda, Me.mnuNewSep01, Me.mnuNewNorma, Me.mnuNewCheckList})
        Me.buNew.Image = My.Resources.Resources.tbrNewWizards24
        resources.ApplyResources(Me.buNew, "buNew")
        Me.buNew.Name = "buNew"
        '
        'mnuNewMacchina
        '
        Me.mnuNewMacchina.Name = "mnuNewMacchina"
        resources.ApplyResources(Me.mnuNewMacchina, "mnuNewMacchina")
        '
        'mnuNewProgetto
        '
        Me.mnuNewProgetto.Name = "mnuNewProgetto"
        resources.ApplyResources(Me.mnuNewProgetto, "mnuNewProgetto")
        '
        'mnuNewAzienda
        '
        Me.mnuNewAzienda.Name = "mnuNewAzienda"
        resources.ApplyResources(Me.mnuNewAzienda, "mnuNewAzienda")
        '
        'mnuNewSep01
        '
        Me.mnuNewSep01.Name = "mnuNewSep01"
        resources.ApplyResources(Me.mnuNewSep01, "mnuNewSep01")
        '
        'mnuNewNorma
        '
        Me.mnuNewNorma.Name = "mnuNewNorma"
        resources.ApplyResources(Me.mnuNewNorma, "mnuNewNorma")
        '
        'mnuNewCheckList
        '
        Me.mnuNewCheckList.Name = "mnuNewCheckList"
        resources.ApplyResources(Me.mnuNewCheckList, "mnuNewCheckList")
        '
        'buManage
        '
        Me.buManage.Image = My.Resources.Resources.tbrManages24
        resources.ApplyResources(Me.buManage, "buManage")
        Me.buManage.Name = "buManage"
        '
        'buHome
        '
        Me.buHome.Image = My.Resources.Resources.tbrHomes24
        resources.ApplyResources(Me.buHome, "buHome")
        Me.buHome.Name = "buHome"
        '
        'barMainSep00
        '
        Me.barMainSep00.Name = "barMainSep00"
        resources.ApplyResources(Me.barMainSep00, "barMainSep00")
        '
        'buSaveAll
        '
        Me.buSaveAll.Image = My.Resources.Resources.tbrSaveAlls24
        resources.ApplyResources(Me.buSaveAll, "buSaveAll")
        Me.buSaveAll.Name = "buSaveAll"
        '
        'barMainSep01
        '
        Me.barMainSep01.Name = "barMainSep01"
        resources.ApplyResources(Me.barMainSep01, "barMainSep01")
        '
        'buUndo
        '
        Me.buUndo.Image = My.Resources.Resources.tbrUndos24
        resources.ApplyResources(Me.buUndo, "buUndo")
        Me.buUndo.Name = "buUndo"
        Me.buUndo.Tag = "0"
        '
        'buRedo
        '
        Me.buRedo.Image = My.Resources.Resources.tbrRedos24
        resources.ApplyResources(Me.buRedo, "buRedo")
        Me.buRedo.Name = "buRedo"
        Me.buRedo.Tag = "1"
        '
        'barMainSep02
        '
        Me.barMainSep02.Name = "barMainSep02"
        resources.ApplyResources(Me.barMainSep02, "barMainSep02")
        Me.barMainSep02.Tag = "2"
        '
        'buCut
        '
        Me.buCut.Image = My.Resources.Resources.tbrCuts24
        resources.ApplyResources(Me.buCut, "buCut")
        Me.buCut.Name = "buCut"
        Me.buCut.Tag = "3"
        '
        'buCopy
        '
        Me.buCopy.Image = My.Resources.Resources.tbrCopys24
        resources.ApplyResources(Me.buCopy, "buCopy")
        Me.buCopy.Name = "buCopy"
        Me.buCopy.Tag = "4"
        '
        'buPaste
        '
        Me.buPaste.Image = My.Resources.Resources.tbrPastes24
        resources.ApplyResources(Me.buPaste, "buPaste")
        Me.buPaste.Name = "buPaste"
        Me.buPaste.Tag = "5"
        '
        'barMainSep03
        '
        Me.barMainSep03.Name = "barMainSep03"
        resources.ApplyResources(Me.barMainSep03, "barMainSep03")
        Me.barMainSep03.Tag = "6"
        '
        'buDelete
        '
        Me.buDelete.Image = My.Resources.Resources.tbrDels24
        resources.ApplyResources(Me.buDelete, "buDelete")
        Me.buDelete.Name = "buDelete"
        Me.buDelete.Tag = "7"
        '
        'buProperties
        '
        Me.buProperties.Image = My.Resources.Resources.tbrPro01s24
        resources.ApplyResources(Me.buProperties, "buProperties")
        Me.buProperties.Name = "buProperties"
        Me.buProperties.Tag = "10"
        '
        'buBuy
        '
        Me.buBuy.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.buBuy, "buBuy")
        Me.buBuy.MergeIndex = 90
        Me.buBuy.Name = "buBuy"
        '
        'barStatus
        '
        Me.hlpProv.SetHelpKeyword(Me.barStatus, resources.GetString("barStatus.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me.barStatus, CType(resources.GetObject("barStatus.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.barStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.panInfo, Me.panProText, Me.panProBar, Me.panDirettiva, Me.panUtente, Me.panDatabase, Me.buLocale})
        resources.ApplyResources(Me.barStatus, "barStatus")
        Me.barStatus.Name = "barStatus"
        Me.barStatus.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.hlpProv.SetShowHelp(Me.barStatus, CType(resources.GetObject("barStatus.ShowHelp"), Boolean))
        '
        'panInfo
        '
        Me.panInfo.Name = "panInfo"
        resources.ApplyResources(Me.panInfo, "panInfo")
        Me.panInfo.Spring = True
        Me.panInfo.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'panProText
        '
        Me.panProText.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.panProText.Image = My.Resources.Resources.UpdZZZs16
        resources.ApplyResources(Me.panProText, "panProText")
        Me.panProText.Margin = New System.Windows.Forms.Padding(2, 3, 0, 2)
        Me.panProText.Name = "panProText"
        '
        'panProBar
        '
        Me.panProBar.Name = "panProBar"
        resources.ApplyResources(Me.panProBar, "panProBar")
        Me.panProBar.Step = 1
        Me.panProBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'panDirettiva
        '
        Me.panDirettiva.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.None), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.panDirettiva.Image = My.Resources.Resources.tbrNormas16
        Me.panDirettiva.Name = "panDirettiva"
        resources.ApplyResources(Me.panDirettiva, "panDirettiva")
        '
        'panUtente
        '
        Me.panUtente.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUserRelogin, Me.mnuUserProperties})
        Me.panUtente.Image = My.Resources.Resources.tbrUtentes16
        Me.panUtente.Name = "panUtente"
        resources.ApplyResources(Me.panUtente, "panUtente")
        '
        'mnuUserRelogin
        '
        Me.mnuUserRelogin.Image = My.Resources.Resources.tbrManUtentis16
        Me.mnuUserRelogin.Name = "mnuUserRelogin"
        resources.ApplyResources(Me.mnuUserRelogin, "mnuUserRelogin")
        '
        'mnuUserProperties
        '
        Me.mnuUserProperties.Image = My.Resources.Resources.tbrPros16
        Me.mnuUserProperties.Name = "mnuUserProperties"
        resources.ApplyResources(Me.mnuUserProperties, "mnuUserProperties")
        '
        'panDatabase
        '
        Me.panDatabase.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.None), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.panDatabase.Image = My.Resources.Resources.tbrConnects16
        Me.panDatabase.Name = "panDatabase"
        resources.ApplyResources(Me.panDatabase, "panDatabase")
        '
        'buLocale
        '
        Me.buLocale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buLocale.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLocaleITA, Me.mnuLocaleENG})
        Me.buLocale.Image = My.Resources.Resources.mnuLocaleITs16
        resources.ApplyResources(Me.buLocale, "buLocale")
        Me.buLocale.Name = "buLocale"
        '
        'mnuLocaleITA
        '
        Me.mnuLocaleITA.Image = My.Resources.Resources.mnuLocaleITs16
        Me.mnuLocaleITA.Name = "mnuLocaleITA"
        resources.ApplyResources(Me.mnuLocaleITA, "mnuLocaleITA")
        '
        'mnuLocaleENG
        '
        Me.mnuLocaleENG.Image = My.Resources.Resources.mnuLocaleENs16
        Me.mnuLocaleENG.Name = "mnuLocaleENG"
        resources.ApplyResources(Me.mnuLocaleENG, "mnuLocaleENG")
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        resources.ApplyResources(Me.ToolStripStatusLabel, "ToolStripStatusLabel")
        '
        'DockPanel
        '
        Me.DockPanel.ActiveAutoHideContent = Nothing
        resources.ApplyResources(Me.DockPanel, "DockPanel")
        Me.DockPanel.DockBackColor = System.Drawing.SystemColors.Control
        Me.DockPanel.DockLeftPortion = 0.27
        Me.DockPanel.Name = "DockPanel"
        Me.DockPanel.ShowDocumentIcon = True
        Me.hlpProv.SetShowHelp(Me.DockPanel, CType(resources.GetObject("DockPanel.ShowHelp"), Boolean))
        DockPanelGradient1.EndColor = System.Drawing.SystemColors.ControlLight
        DockPanelGradient1.StartColor = System.Drawing.SystemColors.ControlLight
        AutoHideStripSkin1.DockStripGradient = DockPanelGradient1
        TabGradient1.EndColor = System.Drawing.SystemColors.Control
        TabGradient1.StartColor = System.Drawing.SystemColors.Control
        TabGradient1.TextColor = System.Drawing.SystemColors.ControlDarkDark
        AutoHideStripSkin1.TabGradient = TabGradient1
        AutoHideStripSkin1.TextFont = New System.Drawing.Font("Tahoma", 8.25!)
        DockPanelSkin1.AutoHideStripSkin = AutoHideStripSkin1
        TabGradient2.EndColor = System.Drawing.SystemColors.ControlLightLight
        TabGradient2.StartColor = System.Drawing.SystemColors.ControlLightLight
        TabGradient2.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripGradient1.ActiveTabGradient = TabGradient2
        DockPanelGradient2.EndColor = System.Drawing.SystemColors.Control
        DockPanelGradient2.StartColor = System.Drawing.SystemColors.Control
        DockPaneStripGradient1.DockStripGradient = DockPanelGradient2
        TabGradient3.EndColor = System.Drawing.SystemColors.ControlLight
        TabGradient3.StartColor = System.Drawing.SystemColors.ControlLight
        TabGradient3.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripGradient1.InactiveTabGradient = TabGradient3
        DockPaneStripSkin1.DocumentGradient = DockPaneStripGradient1
        DockPaneStripSkin1.TextFont = New System.Drawing.Font("Tahoma", 8.25!)
        TabGradient4.EndColor = System.Drawing.SystemColors.ActiveCaption
        TabGradient4.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        TabGradient4.StartColor = System.Drawing.SystemColors.GradientActiveCaption
        TabGradient4.TextColor = System.Drawing.SystemColors.ActiveCaptionText
        DockPaneStripToolWindowGradient1.ActiveCaptionGradient = TabGradient4
        TabGradient5.EndColor = System.Drawing.SystemColors.Control
        TabGradient5.StartColor = System.Drawing.SystemColors.Control
        TabGradient5.TextColor = System.Drawing.SystemColors.ControlText
        DockPaneStripToolWindowGradient1.ActiveTabGradient = TabGradient5
        DockPanelGradient3.EndColor = System.Drawing.SystemColors.ControlLight
        DockPanelGradient3.StartColor = System.Drawing.SystemColors.ControlLight
        DockPaneStripToolWindowGradient1.DockStripGradient = DockPanelGradient3
        TabGradient6.EndColor = System.Drawing.SystemColors.InactiveCaption
        TabGradient6.LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        TabGradient6.StartColor = System.Drawing.SystemColors.GradientInactiveCaption
        TabGradient6.TextColor = System.Drawing.SystemColors.InactiveCaptionText
        DockPaneStripToolWindowGradient1.InactiveCaptionGradient = TabGradient6
        TabGradient7.EndColor = System.Drawing.Color.Transparent
        TabGradient7.StartColor = System.Drawing.Color.Transparent
        TabGradient7.TextColor = System.Drawing.SystemColors.ControlDarkDark
        DockPaneStripToolWindowGradient1.InactiveTabGradient = TabGradient7
        DockPaneStripSkin1.ToolWindowGradient = DockPaneStripToolWindowGradient1
        DockPanelSkin1.DockPaneStripSkin = DockPaneStripSkin1
        Me.DockPanel.Skin = DockPanelSkin1
        '
        'comOpenDB
        '
        Me.comOpenDB.DereferenceLinks = False
        resources.ApplyResources(Me.comOpenDB, "comOpenDB")
        '
        'comSaveDB
        '
        Me.comSaveDB.DefaultExt = "BAK"
        Me.comSaveDB.DereferenceLinks = False
        resources.ApplyResources(Me.comSaveDB, "comSaveDB")
        '
        'hlpProv
        '
        '
        'timUpd
        '
        Me.timUpd.Interval = 500
        '
        'mdiMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DockPanel)
        Me.Controls.Add(Me.barMain)
        Me.Controls.Add(Me.barMenu)
        Me.Controls.Add(Me.barStatus)
        Me.hlpProv.SetHelpKeyword(Me, resources.GetString("$this.HelpKeyword"))
        Me.hlpProv.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.barMenu
        Me.Name = "mdiMain"
        Me.hlpProv.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.barMenu.ResumeLayout(False)
        Me.barMenu.PerformLayout()
        Me.barMain.ResumeLayout(False)
        Me.barMain.PerformLayout()
        Me.barStatus.ResumeLayout(False)
        Me.barStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
