Imports System.Windows.Forms
Imports Jallavik.DataObjects.Library
Imports Jallavik.Framework
Imports Jallavik.Macchine.Datasets
Imports Jallavik.Macchine.Core
Imports Jallavik.Framework.Users
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.App
Public Class frmImportMacchina
    Implements Jallavik.Framework.App.IAppWinStyle
    'variabili globali aggiunte
    Protected factory As DataObjectFactory
    ''' <summary>
    ''' Overwritten before every factory.Create call in priImporta.
    ''' </summary>
    Private sOggetto As String = "Azienda"
    Private lisSubTabelle As List(Of String) = New List(Of String)
    Private lisMacchineSel As List(Of Guid) = New List(Of Guid)
    'nuova variabile per configurazione Riservato:
    Private sSystemConfigValue As String = String.Empty
    ''' <summary>
    ''' Variabile per la memorizzazione della definizione della stringa di stato per la progressbar.
    ''' </summary>
    ''' <remarks></remarks>
    Private sStatus As String = String.Empty


    Private dsDataSource As cemfuDataSet
    Private cmdInternalCommand As DataObjectCommandImpExp
    Private frmMessage As frmImportMessage
    Private frmSubOptions As frmSubExpImp

    Public Sub New(ByVal refCommand As DataObjectCommandImpExp)
        MyBase.New()
        InitializeComponent()
        'Applicazione del look defa aziendale del software
        BaseApp.Current.ApplyStyle(Me)
        'controllo configurazione (VIENE DAL DATABASE, MASTER o UTENTE)

        sSystemConfigValue = If(String.IsNullOrEmpty(clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config")), _
                                         clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config"), clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config"))

        ' Must be assigned before the AddHandler calls, because InternalCommand only returns this
        ' field.
        cmdInternalCommand = refCommand
        AddHandler InternalCommand.ExceptionThrown, AddressOf command_ExceptionThrown
        AddHandler InternalCommand.OperationStateChanged, AddressOf command_OperationStateChanged
        AddHandler InternalCommand.RequestUserFeedBack, AddressOf command_RequestUserFeedBack
        AddHandler InternalCommand.Progress.ExceptionThrown, AddressOf command_ExceptionThrown
        AddHandler InternalCommand.Progress.ProgressChanged, AddressOf command_progress_ProgressChanged
        ' This matches FilterIndex 1 set below; buBrowse_Click changes it according to the filter
        ' the user picks.
        InternalCommand.isCompress = True
        grdPreview.SmallImageList = Framework.UI.Icons.absIconManager.Current.Library(Framework.UI.Icons.enIconSize.PolaLarge)
        hlpProv.HelpNamespace = BaseApp.HelpFile
        diaOpen.Filter = BaseApp.Current.GetDialogFilter("CEM")
        sStatus = BaseApp.GetString("Importazione elementi in corso ({0}%)...")
        diaOpen.FilterIndex = 1
        diaOpen.AddExtension = True
        diaOpen.FileName = String.Empty
        'creazione factory
        If factory Is Nothing Then factory = New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)
        ' All related tables are imported by default; frmSubExpImp may replace this list before
        ' the import starts.
        lisSubTabelle.Add("norPericolo")
        lisSubTabelle.Add("norCartello")
        lisSubTabelle.Add("fraBLOB")
        lisSubTabelle.Add("AziendaLogo")
        lisSubTabelle.Add("Norma")
    End Sub

    ''' <summary>
    ''' Gives the shared style code the title panel to paint.
    ''' </summary>
    Public ReadOnly Property TitleControls() As System.Windows.Forms.Control() Implements Jallavik.Framework.App.IAppWinStyle.TitleControls
        Get
            Return New System.Windows.Forms.Control() {panTitolo}
        End Get
    End Property

#Region "gestione evento comand RequestUserFeedBack"
    Private Sub command_ExceptionThrown(ByVal sender As Jallavik.DataObjects.Library.DataObjectCommand, ByVal e As Jallavik.DataObjects.Library.ExceptionThrownEventArgs)
        BaseApp.Current.EventMan.Generate(2702, e.Exception, InternalCommand.FileName)
        BaseApp.Current.EventMan.Display()
        InternalCommand.OperationState = enImpExpOperationState.Failed
    End Sub

    Private Sub command_OperationStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' DoEvents before and after the update lets the labels repaint during a long import and
        ' lets pending clicks, such as Cancel, be processed while the command is still running.
        System.Windows.Forms.Application.DoEvents()
        Select Case InternalCommand.OperationState
            Case enImpExpOperationState.Failed
                labProgresso.Text = BaseApp.GetString("Operazione di importazione annullata.")
                If BaseApp.Current.EventMan.Generate(2704) Then BaseApp.Current.EventMan.Display()
            Case enImpExpOperationState.ValidatingFile
                labFileError.Text = BaseApp.GetString("Controllo validità del file...")
            Case enImpExpOperationState.Completed
                If Not InternalCommand.IsSimulation Then
                    labProgresso.Text = BaseApp.GetString("Importazione effettuata con successo.")
                Else
                    labProgresso.Text = BaseApp.GetString("La simulazione dell'importazione è stata completata con successo.")
                End If
            Case enImpExpOperationState.Working
                labProgresso.Text = BaseApp.GetString("Importazione elementi in corso...")
            Case enImpExpOperationState.LoadingFile
                labFileError.Text = BaseApp.GetString("Caricamento del file...")
            Case enImpExpOperationState.NotSet
                labProgresso.Text = BaseApp.GetString("Scegli un file per iniziare l'importazione.")
                labFileError.Text = BaseApp.GetString("Nessun file selezionato.")
        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub command_progress_ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        System.Windows.Forms.Application.DoEvents()
        If InternalCommand.OperationState = enImpExpOperationState.Working Then
            ' sStatus holds a {0}% placeholder, so a GlobalProgress of 42 is shown as "(42%)". The
            ' text changes only while Working; the bar is updated in every state.
            labProgresso.Text = String.Format(sStatus, InternalCommand.Progress.GlobalProgress)
        End If
        proProgresso.Value = InternalCommand.Progress.GlobalProgress
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Cancelling this dialog sets both Failed and Canceled. Canceled is what stops the remaining
    ''' steps in priImporta. Failed keeps buOk_Click from raising the success event.
    ''' </summary>
    Private Sub command_RequestUserFeedBack(ByVal sender As Object, ByVal e As Jallavik.DataObjects.Library.RequestUserFeedBackEventArgs)
        FormMessage.UserFeedback = e.UserFeedBack
        FormMessage.Init(e.ExternalData, e.DatabaseData)
        If (FormMessage.ShowDialog(Me) = DialogResult.OK) Then
            e.SkipFeedBack = FormMessage.SkipWindows
            e.UserFeedBack = FormMessage.UserFeedback
        Else
            InternalCommand.OperationState = enImpExpOperationState.Failed
            InternalCommand.Canceled = True
        End If
    End Sub
#End Region

    Public ReadOnly Property DataSource() As cemfuDataSet
        Get
            If dsDataSource Is Nothing Then dsDataSource = New cemfuDataSet
            ' Created lazily and passed to every importer's Execute call.
            Return dsDataSource
        End Get
    End Property

    Public ReadOnly Property InternalCommand() As DataObjectCommandImpExp
        Get
            Return cmdInternalCommand
        End Get
    End Property

    Protected ReadOnly Property FormMessage() As frmImportMessage
        Get
            If frmMessage Is Nothing Then
                ' One instance is reused for every feedback request during an import.
                frmMessage = New frmImportMessage
            End If
            Return frmMessage
        End Get
    End Property

    Protected ReadOnly Property FormSubOptions() As frmSubExpImp
        Get
            If frmSubOptions Is Nothing Then
                frmSubOptions = New frmSubExpImp
            End If
            Return frmSubOptions
        End Get
    End Property

#Region "Gestione operazioni di importazione"
    ''' <summary>
    ''' Resets buttons, grid, selection and the external dataset before loading, so a failed or
    ''' empty file never leaves the previous file's machines selectable.
    ''' </summary>
    Private Sub priPreview()
        Try
            'forzo uno stato di non pronto per il passaggio alla procedura di importazione
            buOk.Enabled = False
            buImportConfig.Enabled = False
            'svuoto la griglia
            grdPreview.SetDataSource(Nothing, String.Empty)
            grdPreview.Enabled = False
            grdPreview.SelectedIndex = -1
            'pulizia lista ed array macchine caricate
            lisMacchineSel = New List(Of Guid)
            'pulizia datasetinterno
            InternalCommand.dsExternal = New cemfuDataSet
            'passo il controllo a libreria per l'anteprima

            InternalCommand.FileName = txtFileName.Text
            InternalCommand.isLoaded = False
            labPreview.Text = BaseApp.GetString("Scegliere le macchine da importare:")
            'chiamata alla procedura della libreria per caricamento file e controllo versione
            If InternalCommand.LoadFile Then
                'caricato necessito controllo versione
                If InternalCommand.CheckVersion(DataSource) Then
                    'agganciato ai pulsanti la possibilità di legge  e iportare il file di configurazione.
                    If buImportConfig.Visible Then
                        ' The button can only be visible when the configuration value is ALL or
                        ' IMP (see Load), so it is enabled only then, and only after the version
                        ' check passes.
                        buImportConfig.Enabled = True
                    End If
                    grdPreview.SetDataSource(InternalCommand.dsExternal, "MacchinaProgettoView")
                    ' The grid count decides whether a selection is possible; the count in the
                    ' label comes from Progress.ItemCount.
                    If grdPreview.Items.Count > 0 Then
                        grdPreview.Enabled = True
                        labPreview.Text = String.Format(BaseApp.GetString("Scegliere le macchine da importare. In totale il file contiene {0} elementi."), InternalCommand.Progress.ItemCount)
                        labFileError.Text = BaseApp.GetString("Il file è valido.")
                        labProgresso.Text = BaseApp.GetString("Scegliere le macchine dall'elenco per iniziare l'importazione.")
                        buAll.Enabled = True
                    Else
                        labFileError.Text = BaseApp.GetString("Questo file non contiene alcuna macchina.")
                        labProgresso.Text = BaseApp.GetString("Scegli un file per iniziare l'importazione.")
                    End If
                    ' Shown after every file that passes the version check, even one with no
                    ' machines.
                    priShowMessage("CEM464.import:config.CheckVersion.Message")
                Else
                    labFileError.Text = BaseApp.GetString("Il formato o la versione del file non è valido.")
                End If
            Else
                labFileError.Text = BaseApp.GetString("Non è stato possibile caricare il file.")
            End If
            proProgresso.Value = 0
        Catch ex As Exception
            labFileError.Text = BaseApp.GetString("Si è verificata un'eccezione non prevista.")
        End Try
    End Sub
    Private Sub priImporta()
        'metodo generico che esegue il ciclo di importazione
        'creo un oggetto dataobjectfactory per la macchina
        Dim oDao As IDataObject(Of System.Data.DataSet)

        ' An exception from any step ends the sequence at that point and is reported as the command's
        ' own ones. The Finally block still shows the closing message and reloads the tree, also after
        ' a cancel.
        Try
            buOk.Enabled = False
            priShowMessage("CEM464.import:config.Execute.Message")
            oDao = Nothing
            'una prima verifica : se abbiamo importato tutte le fraBlob , datiDraft erano inviati assieme al resto e quindi importato comunque.
            'Inizio con questo stralcio e poi mi posso basare sulla sequenza descritta prima
            'IMPORT Preliminare fraBlob
            If lisSubTabelle.Contains("fraBLOB") Then
                'creazione oggetto importatore dell’elemento
                sOggetto = "fraBLOB"
                ' The fraBLOB step is the first one and has no Canceled check. Every later step
                ' checks Canceled, so a cancel from the feedback dialog skips all the remaining
                ' steps.
                oDao = factory.Create(sOggetto)
                'correzione delle propriet  aggiuntive
                InternalCommand.ChildTables.Clear()
                ' ChildTables is cleared before each step so the previous step's table names are
                ' not carried over; each step works on its own table plus Statistiche.
                InternalCommand.ChildTables.Add(sOggetto)
                InternalCommand.ChildTables.Add("Statistiche")
                'import esplicitato sul foglipo descrittivo
                oDao.Execute(DataSource, InternalCommand)
            End If

            'SCELTA e istanza oggetto
            If lisSubTabelle.Contains("norPericolo") And Not InternalCommand.Canceled Then
                'creazione oggetto importatore dell’elemento
                sOggetto = "norPericolo"
                oDao = factory.Create(sOggetto)
                'correzione delle propriet  aggiuntive
                InternalCommand.ChildTables.Clear()
                InternalCommand.ChildTables.Add(sOggetto)
                InternalCommand.ChildTables.Add("Statistiche")
                'import esplicitato sul foglipo descrittivo
                oDao.Execute(DataSource, InternalCommand)
            End If
            'SCELTA e istanza oggetto
            If lisSubTabelle.Contains("norCartello") And Not InternalCommand.Canceled Then
                'creazione oggetto importatore dell’elemento
                sOggetto = "norCartello"
                oDao = factory.Create(sOggetto)
                'correzione delle propriet  aggiuntive
                InternalCommand.ChildTables.Clear()
                InternalCommand.ChildTables.Add(sOggetto)
                InternalCommand.ChildTables.Add("Statistiche")
                'import esplicitato sul foglipo descrittivo
                oDao.Execute(DataSource, InternalCommand)
            End If
            'SCELTA e istanza oggetto
            If lisSubTabelle.Contains("Norma") And Not InternalCommand.Canceled Then
                'creazione oggetto importatore dell’elemento
                sOggetto = "Norma"
                oDao = factory.Create(sOggetto)
                'correzione delle propriet  aggiuntive
                InternalCommand.ChildTables.Clear()
                InternalCommand.ChildTables.Add(sOggetto)
                InternalCommand.ChildTables.Add("Statistiche")

                'import esplicitato sul foglipo descrittivo
                oDao.Execute(DataSource, InternalCommand)
            End If

            'IMPORT Macchine
            'creazione oggetto importatore dell’elemento
            If Not InternalCommand.Canceled Then
                sOggetto = "Macchina"
                oDao = factory.Create(sOggetto)
                'correzione delle propriet  aggiuntive
                InternalCommand.ChildTables.Clear()
                InternalCommand.ChildTables.Add(sOggetto)
                InternalCommand.ChildTables.Add("Statistiche")
                Dim idMacchina As Guid
                ' The list order is the import order. Project machines (flLinea true) are inserted
                ' at the front and single machines appended, so every project is imported before
                ' any single machine. Among projects the last one checked comes first. Canceled is
                ' tested before each machine, so a cancel during one machine stops the rest.
                For Each idMacchina In lisMacchineSel
                    If InternalCommand.Canceled Then
                        Exit For
                    End If
                    ' Each Execute call imports only the machine whose GUID is in KeyValue, so the
                    ' same importer object is reused for the whole selection.
                    InternalCommand.KeyValue = idMacchina
                    'import esplicitato sul foglipo descrittivo
                    oDao.Execute(DataSource, InternalCommand)

                Next
            End If

            'IMPORT relRTFAllegato
            If lisSubTabelle.Contains("fraBLOB") And Not InternalCommand.Canceled Then
                'creazione oggetto importatore dell’elemeto
                'l'import sulle macchine ha già provveduto a creare tutti i collegamenti, questa è solo la splittata dei BLOB  associati alle macchine
                'che si chiama relRTFALllegato.
                sOggetto = "relRTFAllegato"
                ' This runs after the machines because the machine import has already created the
                ' attachment links; this step only splits the BLOBs associated with them. KeyValue
                ' still holds the last machine GUID from the loop and is reset to Nothing before
                ' this step.
                oDao = factory.Create(sOggetto)
                'correzione delle propriet  aggiuntive
                InternalCommand.KeyValue = Nothing
                InternalCommand.ChildTables.Clear()
                InternalCommand.ChildTables.Add(sOggetto)
                InternalCommand.ChildTables.Add("Statistiche")

                'import esplicitato sul foglipo descrittivo
                oDao.Execute(DataSource, InternalCommand)
            End If
        Catch ex As Exception
            ' Failed is set there, so buOk_Click shows no success.
            command_ExceptionThrown(InternalCommand, New ExceptionThrownEventArgs(ex))
        Finally
            ' Shown only when the import configuration defines this key, the same as the message
            ' shown at the start.
            priShowMessage("CEM464.import:config.Execute.Finally.Message")
            WinManager.WinMan.Current.ReloadTree()
        End Try
    End Sub

    ''' <summary>
    ''' Shows nothing when the key has no value in the import configuration; otherwise the text is
    ''' shown read-only in a modal window.
    ''' </summary>
    Private Sub priShowMessage(ByVal sKey As String)
        If Not InternalCommand Is Nothing Then
            Dim myMessageImport As String = Me.InternalCommand.ImportConfig(sKey)
            If Not String.IsNullOrEmpty(myMessageImport) Then
                'Nuova Apertura con messaggio prefissato e non modificabile:
                Dim oFormEI As New Framework.App.frmMsgBoxExtraInfo
                oFormEI.Info = myMessageImport
                oFormEI.ReadOnlyInfo = True
                oFormEI.ShowDialog(Me)
                oFormEI.Dispose()
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' The command is supplied by the caller and can outlive this form. Removing the handlers stops
    ''' it from calling back into a closed form. The dataset is disposed here; if DataSource is read
    ''' again later, a new one is created.
    ''' </summary>
    Private Sub frmImportMacchina_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If dsDataSource IsNot Nothing Then
            dsDataSource.Dispose()
            dsDataSource = Nothing
        End If
        RemoveHandler InternalCommand.ExceptionThrown, AddressOf command_ExceptionThrown
        RemoveHandler InternalCommand.OperationStateChanged, AddressOf command_OperationStateChanged
        RemoveHandler InternalCommand.RequestUserFeedBack, AddressOf command_RequestUserFeedBack
        RemoveHandler InternalCommand.Progress.ExceptionThrown, AddressOf command_ExceptionThrown
        RemoveHandler InternalCommand.Progress.ProgressChanged, AddressOf command_progress_ProgressChanged
    End Sub

    Private Sub frmImportMacchina_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any other value, including empty, leaves the button as the designer set it.
        If sSystemConfigValue = "ALL" Or sSystemConfigValue = "IMP" Then
            buImportConfig.Visible = True
        End If
        'qua la griglia ha le icone, la variabile si disattiverà poi
        grdPreview.ColumnCheckVisible = True
        grdPreview.ColumnRadioVisible = False
        grdPreview.ColumnIconVisible = True


        grdPreview.LoadLayout("DOC.PRO.MAC", True)

    End Sub

    ''' <summary>
    ''' Indeterminate is turned into Unchecked, so a row is either selected or not. The Contains
    ''' checks keep each GUID in the list only once.
    ''' </summary>
    Private Sub grdPreview_CheckStatePutting(ByVal sender As System.Object, ByVal e As Jallavik.Framework.UI.DataListViewCheckStateEventArgs) Handles grdPreview.CheckStatePutting
        'chiamata su mia griglia intera x arrivare sui rowid
        If e.CheckValue = System.Windows.Forms.CheckState.Indeterminate Then
            e.CheckValue = System.Windows.Forms.CheckState.Unchecked
        End If
        ' il rowobject per la listview è direttamente il dv associato
        If Not e.RowObject Is Nothing AndAlso TypeOf (e.RowObject) Is DataRowView Then

            Dim dRow As DataRowView = CType(e.RowObject, DataRowView)
            'nolista gestiti risclass per il momento (non avranno import multiplo) ma solo singolo nell'anagrafica normative.
            Select Case e.CheckValue
                Case System.Windows.Forms.CheckState.Checked
                    Dim idMacchina As Guid = dRow.Item("GUID")
                    'controllo doppio inserimento
                    If Not lisMacchineSel.Contains(idMacchina) Then
                        'doppio inserimento nullo, controllo se macchina progetto o singola:
                        Dim flProg As Boolean = False
                        If Not dRow.Row.IsNull("flLinea") Then
                            flProg = dRow.Item("flLinea")

                        End If
                        If flProg = True Then
                            'progetto, inizio elenco
                            lisMacchineSel.Insert(0, idMacchina)
                        Else
                            'singola in fondo
                            lisMacchineSel.Add(idMacchina)
                        End If
                    End If
                Case System.Windows.Forms.CheckState.Unchecked
                    Dim idMacchina As Guid = dRow.Item("GUID")
                    If lisMacchineSel.Contains(idMacchina) Then
                        lisMacchineSel.Remove(idMacchina)
                    End If
            End Select
            'sistemata verifica avanzamento dei dati. Per ora proteggerei solo la prima import.

            buOk.Enabled = (lisMacchineSel.Count > 0) And (Not txtFileName.Text = String.Empty)

        End If
    End Sub

    Private Sub buBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buBrowse.Click
        If diaOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If Not String.IsNullOrEmpty(diaOpen.FileName) Then
                txtFileName.Text = diaOpen.FileName
                If diaOpen.FilterIndex = 1 Then
                    InternalCommand.isCompress = True
                Else
                    InternalCommand.isCompress = False
                End If

                priPreview()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The form's DialogResult OK is set here, after the import, so when the form is shown as a dialog
    ''' it closes after this handler runs (under Mono a button's own DialogResult closes it before).
    ''' </summary>
    Private Sub buOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buOk.Click
        priImporta()
        If InternalCommand.OperationState <> enImpExpOperationState.Failed Then
            If BaseApp.Current.EventMan.Generate(2701) Then BaseApp.Current.EventMan.Display()
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub buCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buCancel.Click
        ' Has an effect only while Working. In any other state the button just closes the dialog
        ' through its DialogResult.
        If InternalCommand.OperationState = enImpExpOperationState.Working Then
            InternalCommand.Canceled = True
            InternalCommand.OperationState = enImpExpOperationState.Failed
        End If
    End Sub

    Private Sub buHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buHelp.Click
        Help.ShowHelp(Me, hlpProv.HelpNamespace, hlpProv.GetHelpKeyword(Me))
    End Sub
    Private Sub buSubExpChoose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buSubExpChoose.Click
        'passo le sotto tabelle al form inferiore
        FormSubOptions.SubTabelle = lisSubTabelle
        'aggiunta titoli contestuali
        FormSubOptions.TitleWin = String.Format(FormSubOptions.TitleWin, BaseApp.GetString("Importare").ToLower, BaseApp.GetString("Importati da").ToLower)
        FormSubOptions.ShowDialog(Me)
        lisSubTabelle = FormSubOptions.SubTabelle
    End Sub
    Private Sub buAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buAll.Click
        Try
            ' Every row of the table is added, whether or not the grid filter currently shows it.
            ' Machines already in the list keep their position.
            For Each dr As DataRow In InternalCommand.dsExternal.Tables("MacchinaProgettoView").Rows
                Dim idMacchina As Guid = dr.Item("GUID")
                'controllo doppio inserimento
                If Not lisMacchineSel.Contains(idMacchina) Then
                    'doppio inserimento nullo, controllo se macchina progetto o singola:
                    Dim flProg As Boolean = False
                    If Not dr.IsNull("flLinea") Then
                        flProg = dr.Item("flLinea")

                    End If
                    If flProg = True Then
                        'progetto, inizio elenco
                        lisMacchineSel.Insert(0, idMacchina)
                    Else
                        'singola in fondo
                        lisMacchineSel.Add(idMacchina)
                    End If
                    ' No file-name check is needed here, because the table only has rows after a
                    ' file has been loaded.
                    buOk.Enabled = True
                End If
            Next

            grdPreview.CheckedAll()
        Catch ex As Exception
            'se va in errore svuoto per non complicare il codice.
            grdPreview.ClearChecked()
            lisMacchineSel.Clear()
        End Try

    End Sub
    Private Sub cheSimulation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cheSimulation.CheckedChanged
        ' Also switches the OK button caption between Simula and Importa, and shows the simulation
        ' warning label.
        InternalCommand.IsSimulation = cheSimulation.Checked
        labAvvisoSimulato.Visible = InternalCommand.IsSimulation
        If InternalCommand.IsSimulation Then
            buOk.Text = BaseApp.GetString("&Simula")
        Else
            buOk.Text = BaseApp.GetString("&Importa")
        End If
    End Sub

    Private Sub buImportConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buImportConfig.Click
        'apertura del sottoform di gestione delle impostazioni
        If Not InternalCommand Is Nothing Then
            ' "*" returns the key names as a comma-separated list. Empty names are skipped, and
            ' keys with an empty value are not offered in the global scope.
            Dim sAllConfig As String = InternalCommand.ImportConfig("*")
            'gestione delle impostazioni attuali globali (file di settaggio)
            Dim oForm As New frmSubExpImpAboutConfig
            oForm.SetUnCheckAsStringEmpty = True
            oForm.Text = buImportConfig.Text
            oForm.TitleWin = String.Format(oForm.TitleWin, buImportConfig.Text, BaseApp.GetString("Importare").ToLower, BaseApp.GetString("Importati da").ToLower)
            If Not String.IsNullOrEmpty(sAllConfig) Then

                Dim sExpConfigKeys() As String = sAllConfig.Split(New Char() {","c})
                Dim sSingleKey As String
                For Each sSingleKey In sExpConfigKeys
                    If Not String.IsNullOrEmpty(sSingleKey) Then
                        Dim sValue As String = InternalCommand.ImportConfig(sSingleKey)
                        If Not String.IsNullOrEmpty(sValue) Then oForm.GlobalScope.Add(sSingleKey, sValue)
                    End If
                Next
            End If
            'gestione del file di configurazione che possa essere stato caricato per come trasporter originale delle configurazioni 
            Dim sCritWhere As String = " Dato LIKE '%export:config%' OR Dato LIKE '%import:config%' "
            ' User-stored rows whose Dato contains export:config or import:config go into the user
            ' scope; rows with an empty name or value are skipped.
            Dim drConfigurazione() As DataRow = clUtente.CurrentUser.EsportaConfigurazione(sCritWhere, System.Data.DataViewRowState.None)
            If Not drConfigurazione Is Nothing AndAlso drConfigurazione.Length > 0 Then
                For Each dr As DataRow In drConfigurazione
                    Dim sNomeDato As String = If(dr.IsNull("Dato"), String.Empty, dr("Dato").ToString.Trim)
                    Dim sValoreDato As String = If(dr.IsNull("Valore"), String.Empty, dr("Valore").ToString.Trim)
                    If Not String.IsNullOrEmpty(sNomeDato) AndAlso Not String.IsNullOrEmpty(sValoreDato) Then
                        oForm.UserScope.Add(sNomeDato, sValoreDato)
                    End If
                Next
            End If

            ' Every key in the selected scope is written back. With SetUnCheckAsStringEmpty,
            ' unchecked keys are written as empty strings.
            If oForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Dim oValori As Dictionary(Of String, String) = oForm.SelectedScope

                For Each sKey As String In oValori.Keys
                    InternalCommand.ImportConfig(sKey) = oValori(sKey)
                Next
            End If
            oForm.Dispose()
        End If

    End Sub
End Class
