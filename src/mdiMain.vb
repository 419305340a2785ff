' The main MDI window hosts the docked panels and document tabs. It also offers shortcuts that
' reuse or open the home, machine-home and search children, back up or restore the database, and
' launch a small animated sprite form. On load it subscribes to application-wide events (close
' requests, updater, user authorization), builds the search-scope menu from the locale dataset,
' sets up the update and purchase UI, then passes the DockPanel to WinMan, whose init, load and
' reset events call back into the private handlers below. GetContentFromPersistString turns saved
' layout strings back into panels or documents. Closing undoes the subscriptions, pauses the
' updater when updates are pending, writes DockPanel.config and resets WinMan.
#Region " Option statements "
Option Explicit On
#End Region

Imports Jallavik.Framework.App
Imports Jallavik.Framework.Data.Sql
Imports Jallavik.Framework.FileIO
Imports Jallavik.Framework.Reporting
Imports Jallavik.Framework.Reporting.Reports
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Framework.UI.SplashScreen
Imports Jallavik.Framework.UI.Toolbar
Imports Jallavik.Framework.UI.Toolbar.Arch
Imports Jallavik.Framework.UI.Toolbar.CheckList
Imports Jallavik.Framework.UI.Toolbar.Comuni
Imports Jallavik.Framework.Users
Imports Jallavik.Framework.Wasabi
Imports Jallavik.Macchine.Ciclone.Data.Sql
Imports Jallavik.Macchine.Core.ucMain
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Macchine.Core.Files.Sharing
Imports Jallavik.Macchine.Data.Sql
Imports Jallavik.Macchine.Resources
Imports Jallavik.Macchine.Toolbar.Macchine
Imports Jallavik.Framework.UI.Icons
Imports System.IO

Partial Public Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to the events of these menu items.
    ''' </summary>
    Friend WithEvents mnuFileImportMacchina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImportNorma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSep11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExportCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSep12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileImportCollection As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' At load its Text is set from the saved UtenteDS setting.
    ''' </summary>
    Friend WithEvents panUtente As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuUserRelogin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserProperties As System.Windows.Forms.ToolStripMenuItem

#Region " Metodi pubblici "

#Region "Shortcut metodi e proprietà"
    ''' <summary>
    ''' Scans MdiChildren and activates the first frmHome found. Only when none exists is a new one
    ''' created, captioned from its TabText and shown in DockPanel.
    ''' </summary>
    Public Sub GoHome()
        Dim boGiaPresente As Boolean = False
        Dim frmHomeTemp As Form
        Dim frmHomework As frmHome
        For Each frmHomeTemp In Me.MdiChildren
            If TypeOf frmHomeTemp Is frmHome Then
                boGiaPresente = True
                frmHomeTemp.Activate()
                Exit For
            End If
        Next
        If Not boGiaPresente Then
            frmHomework = New frmHome
            ' The caption is copied from TabText before Show, so the window text matches the tab
            ' label.
            frmHomework.Text = frmHomework.TabText
            frmHomework.Show(Me.DockPanel)
        End If
    End Sub

    ''' <summary>
    ''' iPagina is cast to absHomeGenerator.enHomeMacchina. An existing frmHomeMacchina is
    ''' retargeted in place and moved with GoToPage. A new one receives StartupPage before Show, so
    ''' the page is applied when it appears.
    ''' </summary>
    Public Sub GoHomeMacchina(ByVal gGUID As Guid, ByVal iPagina As Integer)
        Dim boGiaPresente As Boolean = False
        Dim frmHomeTemp As Form
        Dim frmHomeWork As frmHomeMacchina
        Dim frmNewHome As frmHomeMacchina
        For Each frmHomeTemp In Me.MdiChildren
            If TypeOf frmHomeTemp Is frmHomeMacchina Then
                frmHomeWork = CType(frmHomeTemp, frmHomeMacchina)
                boGiaPresente = True
                frmHomeWork.GUID = gGUID
                frmHomeWork.GoToPage(CType(iPagina, absHomeGenerator.enHomeMacchina))
                ' TabText is read only after GUID and page have been updated on the reused form.
                frmHomeWork.Text = frmHomeWork.TabText
                frmHomeWork.Activate()
                Exit For
            End If
        Next
        If Not boGiaPresente Then
            frmNewHome = New frmHomeMacchina
            frmNewHome.GUID = gGUID
            frmNewHome.Text = frmNewHome.TabText
            frmNewHome.StartupPage = CType(iPagina, absHomeGenerator.enHomeMacchina)
            frmNewHome.Show(Me.DockPanel)
        End If
    End Sub
    ''' <summary>
    ''' Convenience overload that opens the Home page of the given machine.
    ''' </summary>
    Public Sub GoHomeMacchina(ByVal gGUID As Guid)
        GoHomeMacchina(gGUID, absHomeGenerator.enHomeMacchina.Home)
    End Sub

    ''' <summary>
    ''' Nothing happens unless event 139 is answered Yes. The method then returns True whenever no
    ''' exception occurs, including when the user declines, cancels the dialog or BackupDatabase
    ''' reports failure. It returns False only after an exception, which is shown through event 140
    ''' with its message.
    ''' </summary>
    Public Function BackupDB(Optional ByVal sNomeFile As String = "") As Boolean
        Dim lRit As DialogResult

        Try
            BaseApp.Current.EventMan.Generate(139)
            Select Case BaseApp.Current.EventMan.Display
                Case Framework.App.clEvent.MsgBoxResult.Yes

                    ' ----- Chiusura delle form son1 aperte -----
                    Dim frmTemp As Form
                    ' Every open MDI child is closed before the backup target is chosen.
                    For Each frmTemp In Me.MdiChildren
                        frmTemp.Close()
                    Next

                    If sNomeFile = String.Empty Then
                        ' With no caller-supplied name, the save dialog is prefilled with the
                        ' default name built from "CEM" and "BAK".
                        comSaveDB.FileName = BaseApp.GetDefaultFileName("CEM", "BAK")
                        comSaveDB.InitialDirectory = sNomeFile
                        lRit = comSaveDB.ShowDialog
                        sNomeFile = comSaveDB.FileName
                    Else
                        ' A caller-supplied file name skips the dialog and is treated as
                        ' confirmed.
                        lRit = System.Windows.Forms.DialogResult.OK
                    End If

                    If lRit = DialogResult.OK Then
                        ' If the dialog returns an empty name, nothing is backed up.
                        If (sNomeFile <> String.Empty) Then
                            Dim objConnMan As New clRANU
                            ' The success event 141 is raised only when BackupDatabase returns
                            ' True. A False result shows no message.
                            If objConnMan.BackupDatabase(sNomeFile) Then
                                BaseApp.Current.EventMan.Generate(141)
                                BaseApp.Current.EventMan.Display()
                            End If
                        End If
                    End If
            End Select
            BackupDB = True
        Catch ex As Exception
            BaseApp.Current.EventMan.Generate(140, ex.Message)
            BaseApp.Current.EventMan.Display()
            BackupDB = False
        End Try
    End Function

    ''' <summary>
    ''' Mirrors BackupDB: it uses the same confirmation event 139, closes all children on Yes, then
    ''' restores from the file picked in comOpenDB. Success is shown with event 151 and errors with
    ''' event 150. Because it returns nothing, callers cannot tell the outcome.
    ''' </summary>
    Public Sub RestoreDB()
        Dim lRit As DialogResult

        Try
            ' Gives lRit a defined value before the confirmation prompt.
            lRit = DialogResult.Cancel
            BaseApp.Current.EventMan.Generate(139)
            Select Case BaseApp.Current.EventMan.Display
                Case Framework.App.clEvent.MsgBoxResult.Yes

                    ' ----- Chiusura delle form son1 aperte -----
                    Dim frmTemp As Form
                    For Each frmTemp In Me.MdiChildren
                        frmTemp.Close()
                    Next
                    lRit = comOpenDB.ShowDialog()
                    If lRit = DialogResult.OK Then
                        Dim NomeFile As String = comOpenDB.FileName
                        If (NomeFile <> String.Empty) Then
                            Dim objConnMan As New clRANU
                            If objConnMan.RestoreDatabase(NomeFile) Then
                                BaseApp.Current.EventMan.Generate(151)
                                BaseApp.Current.EventMan.Display()
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            BaseApp.Current.EventMan.Generate(150, ex.Message)
            BaseApp.Current.EventMan.Display()
        End Try
    End Sub

    Public Sub Search(ByVal sSearchedText As String)
        Dim boGiaPresente As Boolean = False

        ' ----- Caso Speciale per l'attivazione della gestione delle property in "realtime" -----
        If sSearchedText = "about:config" Then
            ' Only the Root role can reach the configuration document. For other users, or when
            ' the prompt is not answered Ok, "about:config" falls through to the help check and
            ' then the normal search as literal text.
            If clUtente.CurrentUser.Ruolo = enRuoliUtente.Root Then
                If BaseApp.Current.EventMan.Generate(9701) Then
                    Select Case BaseApp.Current.EventMan.Display
                        Case MsgBoxResult.Ok
                            WinMan.Current.OpenDOC(New OpenDocFormEventArgs("UtenteConfigurazione"))
                            Return
                    End Select
                End If
            End If
        End If

        ' ----- Ricerca Aiuto -----
        If sSearchedText.StartsWith("help:") Then
            ' Example: "help:index" becomes "help:index.htm". IndexOf(":") + 1 = 5, so the topic
            ' passed to ShowHelp is "index.htm". Only the first colon is stripped, so "help:a:b"
            ' gives "a:b.htm".
            If Not sSearchedText.EndsWith(".htm") Then sSearchedText &= ".htm"
            Dim iDamDove As Integer = sSearchedText.IndexOf(":") + 1
            sSearchedText = sSearchedText.Substring(iDamDove)
            Help.ShowHelp(Me, BaseApp.HelpFile, sSearchedText)
            Return
        End If

        Dim frmHomeTemp As Form
        Dim frmSearchTemp As frmHomeSearch
        ' A search child is reused only when its SearchedText equals the requested text. A
        ' different text always opens a new frmHomeSearch.
        For Each frmHomeTemp In Me.MdiChildren
            If TypeOf frmHomeTemp Is frmHomeSearch Then
                frmSearchTemp = CType(frmHomeTemp, frmHomeSearch)
                If frmSearchTemp.SearchedText = sSearchedText Then
                    boGiaPresente = True
                    frmSearchTemp.Activate()
                    Exit For
                End If
            End If
        Next
        If Not boGiaPresente Then
            Dim frmNewSearch As New frmHomeSearch
            frmNewSearch.SearchedText = sSearchedText
            frmNewSearch.Text = frmNewSearch.TabText

            ' Scope filtering applies only when the search-all option is unchecked. Each checked
            ' item's Tag, set at load to the table name, is added to CriteriaTables. If nothing is
            ' checked, no tables are added.
            If Me.mnuSearchAll.CheckState = CheckState.Unchecked Then
                For Each tsItem As ToolStripItem In Me.mnuSearchOptions.DropDownItems
                    ' The name prefix limits the loop to the items built at load from
                    ' SearchTables, which is also what makes the cast to ToolStripMenuItem hold.
                    If tsItem.Name.StartsWith("mnuSearchIn") Then
                        Dim tsMenuItem As ToolStripMenuItem = CType(tsItem, ToolStripMenuItem)
                        If tsMenuItem.CheckState = CheckState.Checked Then
                            frmNewSearch.CriteriaTables.Add(CType(tsMenuItem.Tag, String))
                        End If
                    End If
                Next
            End If
            frmNewSearch.Show(Me.DockPanel)
        End If
    End Sub

    ''' <summary>
    ''' Clears txtSearch.Tag and shows a borderless-style animated form with two 48-pixel frames at
    ''' a random spot. It moves by a random step each tick, then returns focus to the search box.
    ''' </summary>
    Public Sub GoPig()
        txtSearch.Tag = String.Empty

        Dim lstImages As New List(Of Image)(2)
        Dim Pt As New Point
        ' Seeded from Environment.TickCount, so each call gets a different position and direction.
        Dim oRnd As New Random(Environment.TickCount)

        ' X falls anywhere from 0 up to the screen's right edge, and Y only in the upper half. For
        ' example, with Bottom = 1080, Y is in 0..539.
        Pt = New Point(oRnd.Next(0, My.Computer.Screen.Bounds.Right), oRnd.Next(0, My.Computer.Screen.Bounds.Bottom \ 2))

        ' Random.Next(-5, 5) excludes the upper bound, so each step is one of -25, -20, ..., 20. A
        ' result of 0 means no movement on that axis.
        Dim stepX As Integer = oRnd.Next(-5, 5) * 5
        Dim stepY As Integer = oRnd.Next(-5, 5) * 5

        lstImages.Add(absIconManager.Current.GetSingleResourceImage("PigF001", enIconSize.s48))
        lstImages.Add(absIconManager.Current.GetSingleResourceImage("PigF002", enIconSize.s48))

        ' RotateFlip changes the images in place, so frames are mirrored only when the horizontal
        ' step is positive.
        If stepX > 0 Then
            For Each img As Image In lstImages
                img.RotateFlip(RotateFlipType.RotateNoneFlipX)
            Next
        End If

        Dim frmPig As New frmAnimatedForm(lstImages)
        frmPig.Icon = My.Resources.frmPig
        frmPig.Left = Pt.X
        frmPig.Top = Pt.Y
        frmPig.IncrementX = stepX
        frmPig.IncrementY = stepY
        frmPig.Show()

        txtSearch.Focus()
    End Sub

#End Region

#End Region

#Region "Eventi della WinMANAGER"
    ''' <summary>
    ''' Raised by WinMan during initialisation. All four panels are shown docked left in this order.
    ''' File sharing is docked and then hidden, and the archive panel is activated last so its tab
    ''' is the selected one.
    ''' </summary>
    Private Sub eInitDockPanel(ByRef dp As DockPanel)
        Me.panArchivio.Show(dp, DockState.DockLeft)
        Me.panNormativa.Show(dp, DockState.DockLeft)
        Me.panCheckList.Show(dp, DockState.DockLeft)
        Me.panFileSharing.Show(dp, DockState.DockLeft)
        Me.panFileSharing.Hide()
        Me.panArchivio.Activate()
    End Sub
    ''' <summary>
    ''' Raised by WinMan on reset. Each panel is unhooked from its event handlers and its DockPanel,
    ''' its field is set to Nothing, and it is closed with HideOnClose off. After this, all four
    ''' panel fields are Nothing.
    ''' </summary>
    Private Sub eResetDockPanel()
        RemoveHandler panArchivio.eOpenForm, AddressOf pan_eOpenForm
        RemoveHandler panArchivio.eOpenHome, AddressOf panArchivio_eOpenHome
        panArchivio.DockPanel = Nothing
        ' The With block holds its own reference to the panel, so HideOnClose and Close still
        ' reach it after the field has been cleared.
        With panArchivio
            panArchivio = Nothing
            .HideOnClose = False
            .Close()
        End With

        RemoveHandler panNormativa.eOpenForm, AddressOf pan_eOpenForm
        panNormativa.DockPanel = Nothing
        With panNormativa
            panNormativa = Nothing
            .HideOnClose = False
            .Close()
        End With

        RemoveHandler panCheckList.eOpenForm, AddressOf pan_eOpenForm
        panCheckList.DockPanel = Nothing
        With panCheckList
            panCheckList = Nothing
            .HideOnClose = False
            .Close()
        End With

        ' No handlers are removed for panFileSharing, since none are detached for it in this code.
        panFileSharing.DockPanel = Nothing
        With panFileSharing
            panFileSharing = Nothing
            .HideOnClose = False
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Always reports False through boRitorno, so this handler never supplies a saved layout
    ''' itself.
    ''' </summary>
    Private Sub eLoadDockPanel(ByRef dp As DockPanel, ByRef boRitorno As Boolean)
        boRitorno = False
    End Sub
    ''' <summary>
    ''' The first match wins. Panel persist strings are compared with the full type name of the
    ''' current panel instances. A frmHome string produces a fresh frmHome. Anything else must split
    ''' into exactly three comma parts led by "frmDoc". For example, "frmDoc,A,B" calls
    ''' GetDocRef("A", "B"), while "frmDoc,A" returns Nothing.
    ''' </summary>
    Private Function GetContentFromPersistString(ByVal persistString As String) As IDockContent
        If persistString = Me.panNormativa.GetType().ToString() Then
            Return Me.panNormativa
        ElseIf persistString = Me.panArchivio.GetType().ToString() Then
            Return Me.panArchivio
        ElseIf persistString = Me.panCheckList.GetType().ToString() Then
            Return Me.panCheckList
        ElseIf persistString = Me.panFileSharing.GetType().ToString() Then
            Return Me.panFileSharing
        ElseIf persistString = My.Forms.frmHome.GetType().ToString() Then
            Return New frmHome
        Else
            Dim parsedStrings() As String = persistString.Split(CChar(","))
            If parsedStrings.Length <> 3 Then Return Nothing
            If parsedStrings(0) <> "frmDoc" Then Return Nothing
            Return WinMan.Current.GetDocRef(parsedStrings(1), parsedStrings(2))
        End If
    End Function
#End Region

#Region "Gestione ciclo di vita form: Close,Enable"
    ' ----- Caricamento dell'MDI e ricerca dell'ultimo utente connesso -----
    Private Sub mdiMain_Load(ByVal sender As Object, _
                              ByVal e As System.EventArgs) _
                          Handles MyBase.Load
        ' Stays False unless an AutoUpdater exists, in which case it takes
        ' AutoUpdateServiceEnabled.
        Dim boUpdateEnabled As Boolean = False

        SplashScreen.SetStatus(BaseApp.GetString("Caricamento finestra principale..."))
        ' This subscription and the updater and product-registration subscriptions below are all
        ' removed again in mdiMain_FormClosing.
        AddHandler BaseApp.Current.MustCloseCall, AddressOf priMustCloseCall
        ' Mono raises no MdiChildActivate when the last child closes: a child leaving the MDI client merges the bars again.
        AddHandler Me.Controls.OfType(Of MdiClient)().First().ControlRemoved, Sub() reMerge()

        If BaseApp.Current.TasteSpicy IsNot Nothing Then
            If TypeOf BaseApp.Current.TasteSpicy Is clWasabiGUI Then
                AddHandler DirectCast(BaseApp.Current.TasteSpicy, clWasabiGUI).RegisterNewProductWasabi, AddressOf TasteSpicy_RegisterNewProductWasabi
            End If

            If BaseApp.Current.TasteSpicy.AutoUpdater IsNot Nothing Then
                AddHandler BaseApp.Current.TasteSpicy.AutoUpdater.UpdatesAvailableChanged, AddressOf AutoUpdater_UpdatesAvailableChanged
                AddHandler BaseApp.Current.TasteSpicy.AutoUpdater.StateChanged, AddressOf AutoUpdater_StateChanged
                ' Only updates that are already available at load are shown here. Later changes
                ' arrive through UpdatesAvailableChanged.
                If BaseApp.Current.TasteSpicy.AutoUpdater.UpdatesAvailable Then
                    RefreshUpdatesAvailable(BaseApp.Current.TasteSpicy.AutoUpdater)
                End If
                boUpdateEnabled = BaseApp.Current.AutoUpdateServiceEnabled
            End If
        End If

        With My.Settings
            Me.panUtente.Text = .UtenteDS

            AddHandler clUtente.CurrentUser.RequestCurrentUserAuthorization, AddressOf CurrentUser_RequestCurrentUserAuthorization
            AddHandler clUtente.CurrentUser.RequestAnotherUserAuthorization, AddressOf CurrentUser_RequestAnotherUserAuthorization

            hlpProv.HelpNamespace = BaseApp.HelpFile

            Me.Text = BaseApp.Current.WindowsTitle
            Me.mnuHelpAbout.Text = String.Concat(Me.mnuHelpAbout.Text, " ", BaseApp.Current.WindowsTitle, "... ")

            ' ----- Inizializzazioen delle barre -----
            BaseApp.Current.EventMan.Indicate("panDirettiva", .DirettivaDS)

            ' Any localisation other than "it" gets the English locale icon.
            If BaseApp.Localisation = "it" Then
                Me.buLocale.Image = My.Resources.mnuLocaleITs16
            Else
                Me.buLocale.Image = My.Resources.mnuLocaleENs16
            End If

            ' ----- Inizializzazione menù contestuale e gestione -----
            Me.manEditMenu = New clEditMenuManager
            ' The edit-menu manager drives both the Edit menu and the main toolbar, and is
            ' disposed during FormClosing.
            Me.manEditMenu.ConnectMenus(Me.mnuEdit)
            Me.manEditMenu.ConnectButtons(Me.barMain)

            ' Wraps the inner TextBox of the toolbar search box to draw the localized shadow hint.
            Me.custxtSearch = New ucCustomPaintTextBox(Me.txtSearch.TextBox)
            Me.custxtSearch.ShadowText = BaseApp.GetString("Inserisci il testo da cercare")

            Dim dtCollection As DataTable
            If BaseApp.Current.LocaleDataSet.Tables.Contains("SearchTables") Then
                dtCollection = BaseApp.Current.LocaleDataSet.Tables.Item("SearchTables")
                ' Each SearchTables row becomes a scope item: Tabella gives the name suffix and
                ' the Tag, and TabellaDS gives the caption. For example, Tabella "X" produces an
                ' item named "mnuSearchInX" with Tag "X", which is the pattern Search looks for.
                For Each drRoot As DataRow In dtCollection.Rows
                    Dim Nome As String = drRoot.Item("Tabella").ToString
                    Dim NomeVisibile As String = drRoot.Item("TabellaDS").ToString
                    Dim tsItem As New ToolStripMenuItem(NomeVisibile)
                    tsItem.Name = "mnuSearchIn" & Nome
                    tsItem.Tag = Nome
                    tsItem.CheckOnClick = True
                    ' Scope items are created disabled and check on click.
                    tsItem.Enabled = False
                    tsItem.Font = Me.Font
                    Me.mnuSearchOptions.DropDownItems.Add(tsItem)
                Next
            End If

            ' ----- UPDATES Servizio automatico, processi e files -----
            Me.mnuCheckUpdate.Enabled = boUpdateEnabled
            Me.mnuFolderUpdate.Enabled = boUpdateEnabled
            Me.mnuDelUpdate.Enabled = boUpdateEnabled
            ' The "disable update" check always mirrors the enabled state, so it is checked
            ' exactly when the update service is off.
            If boUpdateEnabled = False Then
                Me.mnuDisableUpdate.CheckState = CheckState.Checked
            Else
                Me.mnuDisableUpdate.CheckState = CheckState.Unchecked
            End If

            ' A blocked service locks the option and replaces its caption with the block reason.
            If BaseApp.Current.AutoUpdateServiceBlocked Then
                Me.mnuDisableUpdate.Enabled = False
                Me.mnuDisableUpdate.Text = BaseApp.Current.AutoUpdateServiceBlockedReason
            End If

            ' ----- FileSharing -----
            If BaseApp.Current.ConnectionMan.CheckDatabaseFile Then
                Me.mnuToolManFileSharing.Visible = False
                Me.mnuViewFileSharing.Visible = False
            Else
                Me.mnuViewFileSharing.Visible = clFileSharingConnectionManager.IsSync
            End If


            ' For a clWasabiGUI: a public beta hides the buy button, a demo always shows it, and a
            ' full licence shows it only within 61 grace days. For example, 61 shows it and 62
            ' hides it. Otherwise the button shows only for a demo.
            If BaseApp.Current.TasteSpicy IsNot Nothing AndAlso TypeOf BaseApp.Current.TasteSpicy Is clWasabiGUI Then
                If BaseApp.Current.BetaPubblica Then
                    Me.buBuy.Visible = False
                Else
                    If BaseApp.Current.TasteSpicy.IsDemo Then
                        Me.buBuy.Image = priGenerateGracePeriodDaysPicture()
                        Me.buBuy.Visible = True
                    Else
                        Me.buBuy.Image = priGenerateGracePeriodDaysPicture()
                        Me.buBuy.Visible = BaseApp.Current.TasteSpicy.GracePeriodDays <= 61
                    End If
                End If
            Else
                Me.buBuy.Image = priGenerateGracePeriodDaysPicture()
                Me.buBuy.Visible = BaseApp.Current.TasteSpicy.IsDemo
            End If
        End With

        ' ----- Inizializzazione WinMan -----
        Me.DockPanel.Parent = Me
        ' The handlers are attached before Init(DockPanel), so any of these events raised during
        ' Init reach this form.
        AddHandler WinMan.Current.eInitDockPanel, AddressOf eInitDockPanel
        AddHandler WinMan.Current.eLoadDockPanel, AddressOf eLoadDockPanel
        AddHandler WinMan.Current.eResetDockPanel, AddressOf eResetDockPanel
        WinMan.Current.Init(Me.DockPanel)

        ' ----- Menù di test import -----
        ' Visible = CEM464.ExpImp.System.Config setted to ALL sia per l'utente in uso sia per un ipotetico utente
        ' System che raccoglia le impostazioni di sistema per tutti gli utenti
        Dim objExpImpConfig As Object = If(String.IsNullOrEmpty(clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config")), clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config"), clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config"))
        ' The current user's value takes precedence. The system user's value is used only when the
        ' current one is Nothing or empty. The test-import menu is shown for "ALL" or "IMP".
        Me.mnuFileTestImport.Visible = (objExpImpConfig = "ALL" Or objExpImpConfig = "IMP")

        ' ----- Menù di debug -----
        Me.mnuToolDebug.Visible = False

        ' The home page is opened before the window is maximized and the splash screen is closed.
        GoHome()
        Me.WindowState = FormWindowState.Maximized
        SplashScreen.CloseForm()
    End Sub

    ' ----- Impostazioni precedenti in fare di chiusura -----
    Private Sub mdiMain_FormClosing(ByVal sender As Object, _
                              ByVal e As FormClosingEventArgs) _
                          Handles Me.FormClosing
        ' All cleanup is skipped if another handler has already cancelled the close. Any exception
        ' is swallowed so the exit is not blocked.
        Try
            If Not e.Cancel Then
                ' User settings are saved before any subscription is removed.
                priSaveUserSetting()

                RemoveHandler BaseApp.Current.MustCloseCall, AddressOf priMustCloseCall
                If BaseApp.Current.TasteSpicy IsNot Nothing Then
                    If TypeOf BaseApp.Current.TasteSpicy Is clWasabiGUI Then
                        RemoveHandler DirectCast(BaseApp.Current.TasteSpicy, clWasabiGUI).RegisterNewProductWasabi _
                                   , AddressOf TasteSpicy_RegisterNewProductWasabi
                    End If
                    If BaseApp.Current.TasteSpicy.AutoUpdater IsNot Nothing Then
                        RemoveHandler BaseApp.Current.TasteSpicy.AutoUpdater.UpdatesAvailableChanged, AddressOf AutoUpdater_UpdatesAvailableChanged
                        RemoveHandler BaseApp.Current.TasteSpicy.AutoUpdater.StateChanged, AddressOf AutoUpdater_StateChanged

                        ' ----- Processo in esecuzione, sfilarlo -----
                        If BaseApp.Current.TasteSpicy.AutoUpdater.UpdatesAvailable Then
                            BaseApp.Current.TasteSpicy.AutoUpdater.PauseDownload(True)
                            If TypeOf BaseApp.Current.TasteSpicy.AutoUpdater Is IDisposable Then
                                Dim objTemp As IDisposable = CType(BaseApp.Current.TasteSpicy.AutoUpdater, IDisposable)
                                objTemp.Dispose()
                            End If
                        End If
                    End If
                End If

                ' ----- Fermato il motore updates e quindi il service degli updates non serve più il timer -----
                Me.timUpd.Enabled = False

                ' The layout is written to DockPanel.config in the startup folder before
                ' WinMan.Current.Reset and before the edit-menu manager is disposed.
                Dim sFile As String = Path.Combine(Application.StartupPath, "DockPanel.config")
                Me.DockPanel.SaveAsXml(sFile)
                WinMan.Current.Reset()
                Me.manEditMenu.Dispose()
            End If
        Catch ex As Exception
            ' ----- Nel caso di uscita non è importante tenere conto degli errori -----
        End Try
    End Sub
#End Region

End Class
