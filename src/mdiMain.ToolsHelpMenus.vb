' Handles the main window's tool, window, help, search, licensing and auto-update commands by
' building argument objects and passing them to WinMan, BaseApp services or the four docked panes
' held as fields. Most menu handlers fill a parameter dictionary with titles, image-list names and
' filters, then open a management, document or property form through WinMan.Current. The docked
' panes are created once with the form, so layout reloads and "new item" commands act on the same
' instances. The auto-update part works as a loop: updater events are moved onto the UI thread and
' refresh the status bar, and a timer polls the updater until it reports it is up to date.
#Region " Imports "

Imports System.IO
Imports System.Drawing
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Imports Jallavik.Framework
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Forms
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.Data
Imports Jallavik.Framework.Data.SQL
Imports Jallavik.Framework.Data.Update
Imports Jallavik.Framework.Users
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Framework.UI.Reports
Imports Jallavik.Framework.UI.Docking.DockPanel
Imports Jallavik.Framework.UI.WinManager
Imports Jallavik.Framework.Wasabi
Imports Jallavik.Framework.Nduja

Imports Jallavik.Macchine.Reports
Imports Jallavik.Macchine.Datasets
Imports Jallavik.Macchine.Datasets.cemfuDataSetTableAdapters
Imports Jallavik.Macchine.Core
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Macchine.Core.Files.Sharing
Imports Jallavik.Framework.AutoUpdater.Core

#End Region

Partial Public Class mdiMain
	Inherits Form

	''' <summary>
	''' Used by LoadFromXml to turn each persisted layout entry back into a dock content instance
	''' through GetContentFromPersistString.
	''' </summary>
	Private desDeserializer As New DeserializeDockContent(AddressOf GetContentFromPersistString)
	''' <summary>
	''' The four panes are field initializers, so they already exist when the constructor attaches
	''' their events and before InitializeComponent runs.
	''' </summary>
	Private panArchivio As New frmArchivio
	Private panNormativa As New frmNormativa
	Private panCheckList As New frmCheckList
	Private panFileSharing As New frmFileSharing
	''' <summary>
	''' Holds the report manager most recently created by a menu command. Each report click replaces
	''' it with a new instance.
	''' </summary>
	Private rptManager As absReportMan
	Private custxtSearch As ucCustomPaintTextBox

	Friend WithEvents barStatus As System.Windows.Forms.StatusStrip
	Friend WithEvents barMenu As System.Windows.Forms.MenuStrip
	Friend WithEvents DockPanel As Jallavik.Framework.UI.Docking.DockPanel

	Public Sub New()
		' Archive, standards and check-list panes all send their form-open requests to one shared
		' handler. Only the archive pane also raises eOpenHome.
		AddHandler panArchivio.eOpenForm, AddressOf pan_eOpenForm
		AddHandler panArchivio.eOpenHome, AddressOf panArchivio_eOpenHome
		AddHandler panNormativa.eOpenForm, AddressOf pan_eOpenForm
		AddHandler panCheckList.eOpenForm, AddressOf pan_eOpenForm

		InitializeComponent()

		' Pressing F1 in the search box opens this topic of the application help file rather than
		' the general contents.
		hlpProv.SetHelpKeyword(txtSearch.TextBox, "cem4_Rapida_Finestre_Ricerca.htm")
		hlpProv.SetHelpNavigator(txtSearch.TextBox, HelpNavigator.Topic)
		hlpProv.SetShowHelp(txtSearch.TextBox, True)
		' Mono lays a ToolStripTextBox out with no width: its box keeps the designed one.
		txtSearch.TextBox.MinimumSize = New Size(txtSearch.Width, 0)

		' Marlett is a symbol font, so the options item shows a glyph. Its width and the "search
		' all" item's font are set here so the sub-item does not inherit the glyph font.
		mnuSearchOptions.Font = New Font("Marlett", 11.25!, FontStyle.Regular)
		mnuSearchOptions.Width = 42
		mnuSearchAll.Font = barMenu.Font

		' Gives the event manager the status strip so application messages can be written to it.
		BaseApp.Current.EventMan.StatusBar = barStatus
	End Sub

#Region " Click su menu Normativa "

    Private Sub mnuToolManCheckList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolManCheckList.Click
		' The third argument is a filter that restricts the Norma management list to rows of type
		' CKL, so the same entity serves both standards and check lists.
		Dim aMANArgs As New OpenManFormEventArgs("Norma", String.Empty, " Tipo = 'CKL' ")
		With aMANArgs.Parameters
            .Add("TitleWin", BaseApp.GetString("Gestione check list"))
            .Add("TitleBig", BaseApp.GetString("Tutte le check list"))
			.Add("IMAGELIST.NAME", "NormaTipo")
			' The format string lists the icon sizes, separated by semicolons, that the image list
			' must provide.
			.Add("IMAGELIST.FORMAT", "16;24;32;48;")
		End With

		WinMan.Current.OpenMAN(aMANArgs)

		' When the check-list pane exists but is hidden, it is brought forward next to the
		' management window.
		If panCheckList IsNot Nothing AndAlso Not panCheckList.Visible Then panCheckList.Activate()
	End Sub

	Private Sub mnuToolManPericoli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolManPericoli.Click
		Dim aDOCArgs As New OpenDocFormEventArgs("norPericolo")
		WinMan.Current.OpenDOC(aDOCArgs)
	End Sub

	Private Sub mnuToolManCartelli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolManCartelli.Click
		Dim aDOCArgs As New OpenDocFormEventArgs("norCartello")
		WinMan.Current.OpenDOC(aDOCArgs)
	End Sub

	Private Sub mnuToolManUtenti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolManUtenti.Click
        Dim aMANArgs As New OpenManFormEventArgs("Utente")
        With aMANArgs.Parameters
            .Add("TitleWin", BaseApp.GetString("Gestione utenti"))
            .Add("TitleBig", BaseApp.GetString("Tutti gli utenti"))
            .Add("IMAGELIST.NAME", "UtentePrivilegio")
            .Add("IMAGELIST.FORMAT", "16;24;32;48;")
        End With

        WinMan.Current.OpenMAN(aMANArgs)
    End Sub

	Private Sub mnuToolManSezioni_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolManSezioni.Click
		Dim aDOCArgs As New OpenDocFormEventArgs("FascicoloTecnico")
		WinMan.Current.OpenDOC(aDOCArgs)
	End Sub

#End Region

#Region " Menu Utensili "

	Private Sub mnuToolProSocieta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolProSocieta.Click
		' Guid.Empty means no global company record is set. In that case the command does nothing
		' and no empty property form opens.
		Dim gSocieta As Guid = BaseApp.Current.GlobalGUID("Societa")
		If gSocieta <> Guid.Empty Then

			Dim aProArgs As New OpenProFormEventArgs("Societa", gSocieta)
			WinMan.Current.OpenPRO(aProArgs)
		End If
	End Sub

	Private Sub mnuToolCnnOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolCnnOption.Click
		With BaseApp.Current.ConnectionMan
			' Connection settings reach the registry only when the dialog is confirmed. A
			' cancelled dialog leaves the stored settings as they were.
			If .LoadFromWindow = DialogResult.OK Then
				.SaveToRegistry()
			End If
		End With
	End Sub

    Private Sub mnuToolManModelli_Click(sender As Object, e As EventArgs) Handles mnuToolManModelli.Click
        Dim aFrm As New frmToolModelli
        aFrm.ShowDialog(Me)
    End Sub

    Private Sub mnuToolManFileSharing_Click(sender As Object, e As EventArgs) Handles mnuToolManFileSharing.Click
        Dim aFrm As New frmToolProfile
        ' The profile dialog opens only when WinMan grants the current user permission for that
        ' form.
        If WinMan.Current.CheckAuthorization(aFrm) Then
            aFrm.ShowDialog(Me)
        Else
            aFrm = Nothing
        End If
    End Sub

    Private Sub mnuToolManReport_Click(sender As Object, e As EventArgs) Handles mnuToolManReport.Click
        rptManager = New clReportMan()
        rptManager.ChooseReport(Me)
    End Sub

    Private Sub mnuToolDebug_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolDebug.Click
    End Sub

    Private Sub mnuToolEvents_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolEvents.Click
        ' When no localisation is set, the event-log report falls back to "it". For example, an
        ' empty Localisation yields ("EventLog", "it").
        rptManager = New clReportMan("EventLog", If(BaseApp.Localisation = String.Empty, "it", BaseApp.Localisation))
        ' ChooseReport returns the chosen report class. A null or empty result means no report was
        ' picked, so no data is loaded and no preview opens.
        Dim sClass As String = rptManager.ChooseReport(Me)
        If Not String.IsNullOrEmpty(sClass) Then

            'CREO E CARICO DATASET
            Dim fraDs As New cemfuDataSet
            Using adapter As New fraEventLogTableAdapter
                ' The typed dataset's event-log table is filled through the adapter's FillBy1000
                ' query. The Using block releases the adapter once the rows are copied.
                adapter.FillBy1000(fraDs.fraEventLog)
            End Using

            'SETTO SORGENTE E BASTA. 
            'LE SPECIALIZZAZIONI A VOLTE USANO DATASET TIPIZZATI DIVERSI (xche si spalmano su diverse tabelle) ma comunque derivati, per il resto si appoggiano su ExtendedProperties
            rptManager.NomeClasse = sClass
            rptManager.DataSetSource = fraDs
            ' NomeClasse and DataSetSource must both be set before PrintPreview, because the
            ' preview builds the selected class over that dataset.
            rptManager.PrintPreview(Me)
        End If
    End Sub

#End Region

#Region " Menu Finestra "

    Private Sub mnuWindowLastSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowLastSession.Click
        Try
            ' The saved layout is read from DockPanel.config in the startup folder. If the file is
            ' missing, the current layout stays untouched.
            Dim sFile As String = Path.Combine(Application.StartupPath, "DockPanel.config")
            If File.Exists(sFile) Then
                DockPanel.SuspendLayout(True)
                ' The persistent panes are detached from the dock panel first, so the layout load
                ' can dock these same instances again instead of new ones.
                panArchivio.DockPanel = Nothing
                panNormativa.DockPanel = Nothing
                panCheckList.DockPanel = Nothing
                panFileSharing.DockPanel = Nothing
                ' Open documents are closed before loading, so windows from the current session do
                ' not stay alongside the restored layout.
                For Each dc As IDockContent In DockPanel.Documents
                    dc.DockHandler.Close()
                Next
                DockPanel.LoadFromXml(sFile, desDeserializer)
            End If
        Catch ex As Exception
            ' Any load failure is reported through the event manager. The Finally block still
            ' resumes layout so the panel keeps redrawing.
            BaseApp.Current.EventMan.Generate(ex)
            BaseApp.Current.EventMan.Display()
        Finally
            DockPanel.ResumeLayout(True, True)
        End Try
    End Sub

    Private Sub mnuWindowCloseAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowCloseAll.Click
        ' Every MDI child gets Close, so each form's own closing logic can still run.
        For Each f As Form In Me.MdiChildren
            f.Close()
        Next
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpAbout.Click
        Dim frm As New frmAbout
        ' The about box gets a 32-pixel and a 256-pixel image, and its link text passes through
        ' GetString so it can be localised.
        frm.SetImages(My.Resources.CEM4v4s32, My.Resources.CEM4v4s256)

        frm.URL = BaseApp.GetString("http://www.productsite.example")
        frm.ShowDialog(Me)
        ' ShowDialog does not dispose a modal form, so it is disposed here once the box closes.
        frm.Dispose()
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpContents.Click
        ' The three help commands open the same help file, each on a different navigator page:
        ' contents, index or search.
        Help.ShowHelp(Me, BaseApp.HelpFile, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpIndex.Click
        Help.ShowHelp(Me, BaseApp.HelpFile, HelpNavigator.Index)
    End Sub

    Private Sub mnuHelpSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpSearch.Click
        Help.ShowHelp(Me, BaseApp.HelpFile, HelpNavigator.Find)
    End Sub

    Private Sub mnuHelpPDF_Click(sender As Object, e As EventArgs) Handles mnuHelpPDF.Click
        'Avvio il documento Pdf di supporto al prodotto
        BaseApp.OpenURL(Application.StartupPath & "\Resources\Help\" & BaseApp.GetString("Help.pdf"))
    End Sub

    Private Sub mnuCheckUpdate_Click(sender As Object, e As EventArgs) Handles mnuCheckUpdate.Click
        ' The update commands check that both the licensing object and its updater exist, and do
        ' nothing while the update service is blocked.
        If (BaseApp.Current.TasteSpicy IsNot Nothing) AndAlso (BaseApp.Current.TasteSpicy.AutoUpdater IsNot Nothing) Then
            ' The True argument is passed on every check started from this menu.
            If Not BaseApp.Current.AutoUpdateServiceBlocked Then BaseApp.Current.TasteSpicy.AutoUpdater.CheckUpdates(True)
        End If
    End Sub

    Private Sub mnuDelUpdate_Click(sender As Object, e As EventArgs) Handles mnuDelUpdate.Click
        If (BaseApp.Current.TasteSpicy IsNot Nothing) AndAlso (BaseApp.Current.TasteSpicy.AutoUpdater IsNot Nothing) Then
            If Not BaseApp.Current.AutoUpdateServiceBlocked Then
                ' DeletePatch returns False on failure. The event manager then shows whatever
                ' message the failure raised.
                If Not BaseApp.Current.TasteSpicy.AutoUpdater.DeletePatch Then
                    BaseApp.Current.EventMan.Display()
                End If
            End If
        End If
    End Sub

    Private Sub mnuFolderUpdate_Click(sender As Object, e As EventArgs) Handles mnuFolderUpdate.Click
        If (BaseApp.Current.TasteSpicy IsNot Nothing) AndAlso (BaseApp.Current.TasteSpicy.AutoUpdater IsNot Nothing) Then
            If Not BaseApp.Current.AutoUpdateServiceBlocked Then
                BaseApp.OpenURL(BaseApp.Current.TasteSpicy.AutoUpdater.DefaultLocalFolder)
            End If
        End If
    End Sub

    Private Sub mnuDisableUpdate_Click(sender As Object, e As EventArgs) Handles mnuDisableUpdate.Click
        ' The menu item toggles the update service. Checked means the service is off, and the
        ' check mark follows bEnabled at the end.
        Dim bEnabled As Boolean = BaseApp.Current.AutoUpdateServiceEnabled
        'Se c'è il servizio, ne chiedo l'opt out
        If bEnabled Then
            ' Turning the service off needs a Yes answer to the message raised by Generate(309).
            ' Any other answer leaves the service on and the item unchecked.
            If BaseApp.Current.EventMan.Generate(309) Then
                If BaseApp.Current.EventMan.Display() = clEvent.MsgBoxResult.Yes Then
                    bEnabled = False
                    BaseApp.Current.AutoUpdateServiceEnabled = False
                    If BaseApp.Current.EventMan.Generate(310) Then
                        BaseApp.Current.EventMan.Display()
                    End If
                End If
            End If
        Else
            ' Turning the service back on needs no confirmation. Only the notice from
            ' Generate(311) is shown.
            bEnabled = True
            BaseApp.Current.AutoUpdateServiceEnabled = True
            If BaseApp.Current.EventMan.Generate(311) Then
                BaseApp.Current.EventMan.Display()
            End If
        End If
        'In ogni caso, modifico lo stato del comando
        If Not bEnabled Then
            mnuDisableUpdate.CheckState = CheckState.Checked
        Else
            mnuDisableUpdate.CheckState = CheckState.Unchecked
        End If
    End Sub

#Region " Help topics "

    ''' <summary>
    ''' One handler serves all seven topic items. Each item's Tag carries the topic parameter passed
    ''' to ShowHelp, so a new topic item needs a Tag and an entry in this Handles list.
    ''' </summary>
    Private Sub mnuHelpTopic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpTopic01.Click, mnuHelpTopic02.Click, mnuHelpTopic03.Click, mnuHelpTopic04.Click, mnuHelpTopic05.Click, mnuHelpTopic06.Click, mnuHelpTopic07.Click
        If TypeOf sender Is ToolStripMenuItem Then
            With CType(sender, ToolStripMenuItem)
                Help.ShowHelp(Me, BaseApp.HelpFile, .Tag)
            End With
        End If
    End Sub

	Private Sub mnuHelpSegnalazioni_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpSegnalazioni.Click
		BaseApp.OpenURL("http://www.vendorsite.example/aiutaci.html")
	End Sub

#End Region

#End Region

#Region " Ricerca aspetto "

	Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSearch.KeyDown
		' The special branch runs only when the box holds exactly "PIG" and Control, Alt and Shift
		' are all held.
		If txtSearch.Text = "PIG" AndAlso e.Control AndAlso e.Alt AndAlso e.Shift Then
			Dim bPig As Boolean
			' And does not short-circuit, so every key is polled. Left Control, both Shift keys
			' and Delete must all be down, together with either Add or U.
			bPig = (custxtSearch.GetAsyncKeyState(Keys.LControlKey) <> 0) And (custxtSearch.GetAsyncKeyState(Keys.LShiftKey) <> 0) And (custxtSearch.GetAsyncKeyState(Keys.RShiftKey) <> 0) And ((custxtSearch.GetAsyncKeyState(Keys.Add) <> 0) Or (custxtSearch.GetAsyncKeyState(Keys.U) <> 0)) And (custxtSearch.GetAsyncKeyState(Keys.Delete) <> 0)
			If bPig Then
				GoPig()
				txtSearch.Text = String.Empty
				' Text and Tag are both cleared after the special branch, the same as after a
				' normal search.
				txtSearch.Tag = String.Empty
			End If
		End If

		' Enter starts a search with the typed text and then clears the box, so each search begins
		' from an empty field.
		If e.KeyCode = Keys.Enter Then
			Me.Search(txtSearch.Text)
			txtSearch.Text = String.Empty
			txtSearch.Tag = String.Empty
		End If
	End Sub

	Private Sub mnuSearchAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSearchAll.CheckedChanged
		' While "search all" is checked, every option whose name starts with mnuSearchIn is
		' disabled, and unchecking enables them again. Options named otherwise are not changed.
		Dim ischecked As Boolean = mnuSearchAll.CheckState = CheckState.Checked
		Dim tsItem As ToolStripItem
		For Each tsItem In mnuSearchOptions.DropDownItems
			If tsItem.Name.StartsWith("mnuSearchIn") Then
				tsItem.Enabled = Not ischecked
			End If
		Next
	End Sub

#End Region

#Region " Apertura forms PRO da toolbar e menu "

	Private Sub mnuNewMacchina_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewMacchina.Click
		Dim aProArgs As New OpenProFormEventArgs("Macchina")
		' The tree is reloaded only when OpenPRO succeeds and the form closes with OK, so a
		' cancelled new item costs no reload.
		If WinMan.Current.OpenPRO(aProArgs) AndAlso aProArgs.FormResult = DialogResult.OK Then WinMan.Current.ReloadTree()
	End Sub

	Private Sub mnuNewProgetto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewProgetto.Click
		Dim aProArgs As New OpenProFormEventArgs("Progetto")
		If WinMan.Current.OpenPRO(aProArgs) AndAlso aProArgs.FormResult = DialogResult.OK Then WinMan.Current.ReloadTree()
	End Sub

	Private Sub mnuNewAzienda_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewAzienda.Click
		Dim aProArgs As New OpenProFormEventArgs("Azienda")
		If WinMan.Current.OpenPRO(aProArgs) AndAlso aProArgs.FormResult = DialogResult.OK Then WinMan.Current.ReloadTree()
	End Sub

	Private Sub mnuNewNorma_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewNorma.Click
		Dim aProArgs As New OpenProFormEventArgs("Norma")
		' New standards refresh the standards pane's tree, not the main tree that WinMan reloads
		' for machines, projects and companies.
		If WinMan.Current.OpenPRO(aProArgs) AndAlso aProArgs.FormResult = DialogResult.OK Then panNormativa.ReloadTree()
	End Sub

	Private Sub mnuNewCheckList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewCheckList.Click
		Dim aProArgs As New OpenProFormEventArgs("Norma")
		' Check lists are Norma records with TIPO set to CKL, so this parameter decides which pane
		' the new record belongs to.
		aProArgs.Parameters.Add("TIPO", "CKL")
		If WinMan.Current.OpenPRO(aProArgs) AndAlso aProArgs.FormResult = DialogResult.OK Then panCheckList.ReloadTree()
	End Sub

	''' <summary>
	''' The toolbar button and the File menu item share this handler, so both open the same company
	''' list sorted by RagioneSociale.
	''' </summary>
	Private Sub buManage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buManage.Click, mnuFileManage.Click
		Dim aManArgs As New OpenManFormEventArgs("Azienda", String.Empty)

        With aManArgs.Parameters
            .Add("TitleWin", BaseApp.GetString("Gestione aziende"))
            .Add("TitleBig", BaseApp.GetString("Tutte le aziende"))
            .Add("ORDER", " RagioneSociale ASC ")

            .Add("IMAGELIST.NAME", "StatoAzienda")
            .Add("IMAGELIST.FORMAT", "16;24;32;48;")
        End With

        WinMan.Current.OpenMAN(aManArgs)
    End Sub

#End Region

#Region " Bottoni di installazione "

    Private Sub buBuy_Click(sender As Object, e As EventArgs) Handles buBuy.Click
        If BaseApp.Current.TasteSpicy IsNot Nothing Then
            'Controllo Wasabi
            If TypeOf BaseApp.Current.TasteSpicy Is clWasabiGUI Then
                Dim oWasabi As clWasabiGUI = CType(BaseApp.Current.TasteSpicy, clWasabiGUI)
                oWasabi.ForceAdvice = True
                If oWasabi.IsDemo Then
                    'Se si naviga e si torna indietro, controllo se è stato attivato il codice
                    oWasabi.CheckActivation()
                    ' Activation is rechecked before reading IsDemo, so a code entered during this
                    ' visit hides the button at once.
                    buBuy.Visible = oWasabi.IsDemo
                Else
                    'Controllo che i giorni di grazia siano meno di 61
                    oWasabi.CheckActivation()
                    ' For example, 60 grace days keep the button visible and 61 hide it.
                    buBuy.Visible = oWasabi.GracePeriodDays < 61
                End If
                'Controllo Nduja
            ElseIf TypeOf BaseApp.Current.TasteSpicy Is clNdujaGUI Then
                Dim oNduja As clNdujaGUI = CType(BaseApp.Current.TasteSpicy, clNdujaGUI)
                oNduja.ForceAdvice = True
                If oNduja.IsDemo Then
                    'SE NON HO LICENZA -> devo andare a recuperare le conf dell'updater
                    Dim sStartTime As String = clUtente.SystemUser.Configurazione("CEM463.Updater.System.Config").Trim
                    oNduja.Configuration("DemoStartTimeStamp") = sStartTime
                    'Se si naviga e si torna indietro, controllo se è stato attivato il codice
                    oNduja.CheckActivation()
                    buBuy.Visible = oNduja.IsDemo
                Else
                    'Controllo che i giorni di grazia siano meno di 61
                    oNduja.CheckActivation()
                    buBuy.Visible = oNduja.GracePeriodDays < 61
                End If
            End If
        End If
    End Sub

#End Region

#Region " AutoUpdate "

    ''' <summary>
    ''' Updates the status-bar progress text, bar and state icon from the updater. When no updates
    ''' are available, both status items are hidden.
    ''' </summary>
    Public Sub RefreshAutoUpdateState(ByVal updater As absAutoupdater)
        If updater IsNot Nothing Then
            Try
                'Gestione della StatusBar per il download degli aggiornamenti
                If updater.UpdatesAvailable Then
                    ' Progress is shown as a whole percentage. For example, 42.6 shows "43%", and
                    ' CInt rounds it to 43 for the bar.
                    panProText.Text = String.Format("{0:0}%", updater.Progress)
                    panProBar.Value = CInt(updater.Progress)
                    Select Case updater.State
                        Case enDownloaderState.UpToDate 'Ricerca completata senza errori, non ci sono aggiornamenti
                            'Disabilito la timer di aggiornamento dello stato
                            panProText.Image = updater.StateImage(16)
                            ' Only the UpToDate state stops the polling timer. Every other state
                            ' keeps the timer running and only refreshes the 16-pixel state image.
                            timUpd.Enabled = False
                        Case enDownloaderState.NoConnectionAvailable 'Errore nella ricerca degli aggiornamenti
                            panProText.Image = updater.StateImage(16)
                        Case enDownloaderState.RepeatCheck, enDownloaderState.ManifestIsLoaded, enDownloaderState.SearchingUpdates, enDownloaderState.Downloading
                            panProText.Image = updater.StateImage(16)
                        Case enDownloaderState.UpdateNeedRestart 'Update completato, è necessario riavviare l'applicazione
                            panProText.Image = updater.StateImage(16)
                        Case enDownloaderState.UpdatesAreInstalled 'Update completato, non è necessario riavviare l'applicazione
                            panProText.Image = updater.StateImage(16)
                        Case Else 'Stato Ignoto
                            panProText.Image = updater.StateImage(16)
                    End Select
                    panProBar.Visible = True
                    panProText.Visible = True
                Else
                    panProBar.Visible = False
                    panProText.Visible = False
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub RefreshUpdatesAvailable(ByVal updater As absAutoupdater)
        If updater IsNot Nothing Then
            Try
                Dim bAuto As Boolean = updater.UpdatesAvailable
                panProBar.Visible = bAuto
                panProText.Visible = bAuto
                If bAuto Then
                    ' While updates are available, the timer polls every 500 ms. When none are
                    ' available, the timer stops and the status items are hidden.
                    timUpd.Interval = 500
                    timUpd.Enabled = bAuto
                Else
                    timUpd.Enabled = bAuto
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub timUpd_Tick(sender As Object, e As EventArgs) Handles timUpd.Tick
        'Provo a rifare in ogni caso la barra
        timUpd.Enabled = False
        If (BaseApp.Current.TasteSpicy IsNot Nothing) AndAlso (BaseApp.Current.TasteSpicy.AutoUpdater IsNot Nothing) Then
            RefreshAutoUpdateState(BaseApp.Current.TasteSpicy.AutoUpdater)
            ' Up to date: the refresh stopped the polling timer, and it stays stopped.
            If BaseApp.Current.TasteSpicy.AutoUpdater.State = enDownloaderState.UpToDate Then Return
        End If
        ' In every state other than UpToDate, and when no updater exists, polling starts again
        ' after the refresh.
        timUpd.Enabled = True
    End Sub

    Private Sub AutoUpdater_StateChanged(sender As Object, e As EventArgs)
        If sender IsNot Nothing AndAlso TypeOf (sender) Is absAutoupdater Then
            Dim updater As absAutoupdater = CType(sender, absAutoupdater)
            ' Updater events can arrive off the UI thread, so the refresh is called through
            ' InvokeSafeMethod2 with the method named as a string. Renaming RefreshAutoUpdateState
            ' or RefreshUpdatesAvailable means changing these strings too.
            BaseApp.Current.ThreadSafeCalls.InvokeSafeMethod2(True, Me, Me, "RefreshAutoUpdateState", updater)
        End If
    End Sub

    Private Sub AutoUpdater_UpdatesAvailableChanged(sender As Object, e As EventArgs)
        If sender IsNot Nothing AndAlso TypeOf (sender) Is absAutoupdater Then
            Dim updater As absAutoupdater = CType(sender, absAutoupdater)
            BaseApp.Current.ThreadSafeCalls.InvokeSafeMethod2(True, Me, Me, "RefreshUpdatesAvailable", updater)
        End If
    End Sub

    ''' <summary>
    ''' Clicking or double-clicking the progress items shows the application's main form owned by
    ''' this window when it is hidden, and hides it otherwise. This happens only when an updater
    ''' exists.
    ''' </summary>
    Private Sub panPro_Click(sender As Object, e As EventArgs) Handles panProBar.Click, panProBar.DoubleClick, panProText.Click, panProText.DoubleClick
        If (BaseApp.Current.TasteSpicy IsNot Nothing) AndAlso (BaseApp.Current.TasteSpicy.AutoUpdater IsNot Nothing) Then
            If Not BaseApp.Current.MainForm.Visible Then
                BaseApp.Current.MainForm.Show(Me)
            Else
                BaseApp.Current.MainForm.Hide()
            End If
        End If
    End Sub

#End Region

#Region " Wasabi "

    Private Sub priMustCloseCall(sender As Object, e As CancelEventArgs)
        ' Clears any earlier cancel request before closing, so the close started here is not
        ' vetoed by these arguments.
        e.Cancel = False
        Close()
    End Sub

    Private Sub TasteSpicy_RegisterNewProductWasabi(sender As clWasabiGUI, e As RegisterNewProductWasabiCancelEventArgs)
        ' The product code from the event is stored on the licensing object before activation is
        ' checked, so the check runs against the new code.
        sender.CodiceProdotto = e.ProductCode 'Recupero il codice dell'installazione per registrare Cem4 subito
        ' Registration is cancelled when CheckActivation returns False.
        e.Cancel = Not sender.CheckActivation
    End Sub

#End Region

End Class
