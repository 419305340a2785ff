' Lets the user tick machines in a grid, choose a target file and format, and export the ticked
' machines through a data-object command. On load, the "GetMacchine" command fills dsCEM and the
' grid is bound to its MacchinaProgettoView table. Ticking a row records its GUID in
' lisMacchineSel and marks the row Modified, which is how priEsporta later finds the rows to copy
' into a separate dataset. priCreateCommand builds the command only on the first export, choosing
' the type from the save dialog's filter index and listing the child tables to load. State,
' progress and exception events from the command update the labels and progress bar, and
' Application.DoEvents keeps the form responsive during the export loop.
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.Users
Imports Jallavik.Framework.UI.Icons
Imports Jallavik.Macchine.Datasets
Imports Jallavik.Macchine.Core.Export
Imports Jallavik.Macchine.Core.Export.ePUB
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Core
Imports Jallavik.Macchine.Reports

Public Class frmExportMacchina
    Implements IAppWinStyle

#Region "Declarations"
    '-- Factory
    Protected factory As DataObjectFactory

    '-- Oggetto da processare
    Private sOggetto As String = "FascicoloTecnico"

    '-- Sotto comando dell'export
    Private command As DataObjectCommand = Nothing

    '-- Dataset
    Private dsCEM As New cemfuDataSet

    '- password non provvista dall'utente, recupero del programma
    Private dicExportConfig As Dictionary(Of String, String)

    'Dato SYSTEM
    Private sSystemConfigValue As String = String.Empty

    '-- Messaggio della progress bar
    Private sStatus As String = String.Empty
    ''' <summary>
    ''' Created on first use in buSubExpChoose_Click and then reused, so the sub-table dialog keeps
    ''' its state between openings.
    ''' </summary>
    Private fSub As frmSubExpImp
    ''' <summary>
    ''' Names of optional tables that priCreateCommand tests with Contains; the constructor fills it
    ''' with defaults and the sub-table dialog replaces it.
    ''' </summary>
    Private lisSubTabelle As New List(Of String)

#End Region

#Region "Form Related"
    ''' <summary>
    ''' Identifica lo standard
    ''' </summary>
    ''' <value>Standard utilizzato</value>
    Public ReadOnly Property TitleControls() As Control() Implements IAppWinStyle.TitleControls
        Get
            ' The title panel is returned so the application style can treat it as the window's
            ' title area.
            Return New Control() {panTitolo}
        End Get
    End Property
#End Region

#Region "Gestione comando"

    ''' <summary>
    ''' Called by the command's and its Progress's ExceptionThrown events, and directly by
    ''' priEsporta; sender is Nothing when the failure happens before any command has been built.
    ''' </summary>
    Private Sub command_ExceptionThrown(ByVal sender As Jallavik.DataObjects.Library.DataObjectCommand, ByVal e As Jallavik.DataObjects.Library.ExceptionThrownEventArgs)
        'Genero l'eventuale eccezione
        BaseApp.Current.EventMan.Generate(2602, e.Exception, txtFileName.Text)

        'Visualizzo le eventuali eccezioni
        BaseApp.Current.EventMan.Display()

        'Annullo, se il comando è stato creato
        If sender IsNot Nothing Then CType(sender, ICommandExporter).OperationState = enImpExpOperationState.Aborted
    End Sub

    ''' <summary>
    ''' Maps each operation state to a label text: CheckingFormat and SavingFile write to
    ''' labFileError, and the other states write to labProgresso.
    ''' </summary>
    Private Sub command_OperationStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        Application.DoEvents()
        Select Case CType(sender, ICommandExporter).OperationState
            Case enImpExpOperationState.Aborted
                'Aggiorno le label
                labProgresso.Text = BaseApp.GetString("Operazione di esportazione annullata.")
                'Genero il messaggio
                If BaseApp.Current.EventMan.Generate(2604) Then
                    'Visualizzo il messaggio.
                    BaseApp.Current.EventMan.Display()
                End If
            Case enImpExpOperationState.CheckingFormat
                labFileError.Text = BaseApp.GetString("Controllo validità del file...")
            Case enImpExpOperationState.Finished
                'Aggiorno le label
                labProgresso.Text = BaseApp.GetString("Esportazione effettuata con successo.")
            Case enImpExpOperationState.Saving
                'Aggiorno le label
                labProgresso.Text = BaseApp.GetString("Esportazione elementi in corso...")
            Case enImpExpOperationState.SavingFile
                labFileError.Text = BaseApp.GetString("Salvataggio del file...")
            ' The initial state resets both labels to their prompts for machine and file
            ' selection.
            Case enImpExpOperationState.inizialize
                'Aggiorno le label
                labProgresso.Text = BaseApp.GetString("Scegli una o più macchine da esportare.")
                labFileError.Text = BaseApp.GetString("Nessun file selezionato.")
        End Select
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' sStatus holds a {0} placeholder, so a GlobalProgress of 40 shows as "Esportazione elementi
    ''' in corso (40%)..." and also sets the bar to 40.
    ''' </summary>
    Private Sub command_progress_ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Application.DoEvents()
        'Aggiorno la progressbar e la label di stato.
        labProgresso.Text = String.Format(sStatus, command.Progress.GlobalProgress)
        proProgresso.Value = command.Progress.GlobalProgress
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Copies the ticked machine rows into a fresh dataset, builds the command if needed, then runs
    ''' the export once for each selected GUID; buOk stays disabled while this runs.
    ''' </summary>
    Private Sub priEsporta()
        Dim dataObject As IDataObject(Of DataSet)
        Dim dsCEMExternal As cemfuDataSet
        Try
            'Disabilito.
            buOk.Enabled = False
            'Istanzio il dataobject.
            dataObject = factory.Create(sOggetto)
            dsCEMExternal = New cemfuDataSet
            ' Rows with DataViewRowState.ModifiedCurrent are the ones ticked in the grid, because
            ' ticking calls SetModified and unticking calls RejectChanges.
            Dim arrMacchine() As DataRow = dsCEM.MacchinaProgettoView.Select(String.Empty, String.Empty, DataViewRowState.ModifiedCurrent)

            For Each row As cemfuDataSet.MacchinaProgettoViewRow In arrMacchine
                ' ImportRow copies each row into dsCEMExternal, so the export works on its own
                ' dataset rather than on the one bound to the grid.
                dsCEMExternal.Tables("MacchinaProgettoView").ImportRow(row)
            Next

            'creo il comando se non ancora creato.
            priCreateCommand(dsCEMExternal)

            ' ItemCount is set to the number of selected GUIDs, and each Execute call reuses the
            ' same dataset and command with only KeyValue changed.
            Dim macGuid As Guid
            'Imposto il numero totale macchine
            command.Progress.ItemCount = lisMacchineSel.Count
            For Each macGuid In lisMacchineSel
                command.KeyValue = macGuid
                dataObject.Execute(dsCEMExternal, command)
            Next

        Catch ex As Exception
            ' Reported as the command's own exceptions are, so buOk_Click shows no success.
            command_ExceptionThrown(command, New ExceptionThrownEventArgs(ex))
        Finally
            ' The button is re-enabled in Finally, so it comes back after both success and
            ' failure.
            buOk.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when command is Nothing, so the format, file name, dataset and configuration given
    ''' here come from the first export.
    ''' </summary>
    Private Sub priCreateCommand(ByVal dsExternal As DataSet)

        Dim bFullExport As Boolean = False

        If command Is Nothing Then

            ' Filter indexes 1 and 2 build the import/export command and index 3 builds the ePUB
            ' command.
            Select Case diaSave.FilterIndex
                'Selezionato il filtro del PUB compresso
                Case 1, 2
                    command = New DataObjectCommandImpExp("Export" & sOggetto)
                    With CType(command, DataObjectCommandImpExp)
                        'Aggiungo il gestore degli eventi.
                        AddHandler .OperationStateChanged, AddressOf command_OperationStateChanged
                        'Aggiurno il gestore degli eventi.
                        AddHandler .ExceptionThrown, AddressOf command_ExceptionThrown

                        '-- Per Evidenziare l'export completo.
                        .FileName = txtFileName.Text
                        .dsExternal = dsExternal

                        'Aggiungo la gestione delle eccezioni, degl'aggiornamenti del comando
                        AddHandler .Progress.ExceptionThrown, AddressOf command_ExceptionThrown
                        AddHandler .Progress.ProgressChanged, AddressOf command_progress_ProgressChanged

                        ' isCompress is True only for filter index 1; index 2 gives the same
                        ' command uncompressed.
                        .isCompress = diaSave.FilterIndex = 1

                        ' Each key chosen in the configuration dialog is copied into the command's
                        ' ExportConfig.
                        If Not dicExportConfig Is Nothing AndAlso dicExportConfig.Count > 0 Then
                            For Each d As String In dicExportConfig.Keys
                                .ExportConfig(d) = dicExportConfig.Item(d)
                            Next
                        End If
                    End With
                Case 3
                    'Creo il comando
                    command = New commandEPUBFascicoloTecnico("Export" & sOggetto)

                    With CType(command, commandEPUBFascicoloTecnico)
                        'Aggiungo il gestore degli eventi.
                        AddHandler .OperationStateChanged, AddressOf command_OperationStateChanged
                        'Aggiurno il gestore degli eventi.
                        AddHandler .ExceptionThrown, AddressOf command_ExceptionThrown

                        '-- Per Evidenziare l'export completo.
                        .FileName = txtFileName.Text

                        .dsExternal = dsExternal

                        'Aggiungo la gestione delle eccezioni, degl'aggiornamenti del comando
                        AddHandler .Progress.ExceptionThrown, AddressOf command_ExceptionThrown
                        AddHandler .Progress.ProgressChanged, AddressOf command_progress_ProgressChanged

                        ' The ePUB format forces a full export, which adds every optional table
                        ' below plus the "FullExport" entry.
                        bFullExport = True

                        If Not dicExportConfig Is Nothing AndAlso dicExportConfig.Count > 0 Then
                            For Each d As String In dicExportConfig.Keys

                                .ExportConfig(d) = dicExportConfig.Item(d)

                            Next
                        End If
                    End With
            End Select
            ' Table names are appended to the list returned by ChildTables in this order, and the
            ' loop at the end reads them back from command.ChildTables.
            Dim lisChild As List(Of String) = command.ChildTables
            'carico le tabelle di primo livello
            lisChild.Add("FascicoloTecnico")
            lisChild.Add("Macchina")
            lisChild.Add("Progetto")

            lisChild.Add("Azienda")
            ' Optional tables such as this one are added only when they are chosen in the
            ' sub-table dialog or when bFullExport is set.
            If lisSubTabelle.Contains("AziendaLogo") Or bFullExport Then
                lisChild.Add("AziendaLogo")
            End If

            lisChild.Add("relMacchinaNorma")

            'carico le tabelle figlie di FTAS
            lisChild.Add("docFTAS")
            lisChild.Add("docFTASScheda")
            lisChild.Add("docFTASSchedaVR")

            'carico tutte le rel della vr
            lisChild.Add("relVRCartello")
            If lisSubTabelle.Contains("norCartello") Or bFullExport Then
                lisChild.Add("norCartello")
            End If

            lisChild.Add("relVRPericolo")
            If lisSubTabelle.Contains("norPericolo") Or bFullExport Then
                lisChild.Add("norPericolo")
            End If

            lisChild.Add("relVRRequisito")

            'carico tutte le allegati di macchina
            lisChild.Add("docFTDC")
            lisChild.Add("docFTDF")
            lisChild.Add("docFTMC")
            lisChild.Add("docFTMCDato")
            lisChild.Add("docFTEsterno")

            '-- per il fraBlob
            If lisSubTabelle.Contains("fraBLOB") Or bFullExport Then
                lisChild.Add("fraBLOB")
                lisChild.Add("relRTFAllegato")
            End If

            If lisSubTabelle.Contains("Norma") Or bFullExport Then
                lisChild.Add("Norma")
                lisChild.Add("Requisito")
            End If

            If bFullExport Then
                lisChild.Add("FullExport")
            End If

            'carico statistiche
            lisChild.Add("Statistiche")

            ' Clears only the local reference to the list.
            lisChild = Nothing

            ' ClearBeforeFill is turned off for every listed table, so the per-machine Execute
            ' calls in priEsporta do not ask for earlier fills to be cleared.
            For Each table As String In command.ChildTables
                command.LoadParameters(table).ClearBeforeFill = False
            Next table
        End If
    End Sub

#End Region

#Region "Funzioni private"
    ''' <summary>
    ''' Returns True only when the grid layout loads and the machine query runs; on a layout failure
    ''' it falls through and returns False. Exceptions are reported, and the caller ignores the
    ''' result.
    ''' </summary>
    Private Function priLoadMacchine() As Boolean
        Try
            grdPreview.ColumnCheckVisible = True
            grdPreview.ColumnRadioVisible = False
            grdPreview.ColumnIconVisible = True

            If grdPreview.LoadLayout("DOC.PRO.MAC", True) Then
                Dim fact As IDataObject(Of DataSet) = factory.Create("FascicoloTecnico")
                Dim comando As New DataObjectCommand("GetMacchine")
                fact.Execute(dsCEM, comando)
                ' The grid shows the same rows that priEsporta later filters by their Modified
                ' state.
                grdPreview.SetDataSource(dsCEM, "MacchinaProgettoView")
                Return True
            End If
        Catch ex As Exception
            BaseApp.Current.EventMan.Generate(ex)
            BaseApp.Current.EventMan.Display()
        End Try
    End Function


#End Region

#Region "Gestione Eventi"
    ''' <summary>
    ''' OK is enabled only when at least one machine is already ticked, which matches the rule in
    ''' grdPreview_CheckStatePutting.
    ''' </summary>
    Private Sub buBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buBrowse.Click

        If diaSave.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso _
        Not String.IsNullOrEmpty(diaSave.FileName) Then
            txtFileName.Text = diaSave.FileName
            buOk.Enabled = lisMacchineSel.Count > 0
        End If

    End Sub

    ''' <summary>
    ''' The success message is skipped when no command exists or when the state is Aborted, which is
    ''' set by the exception handler and by Cancel.
    ''' </summary>
    Private Sub buOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buOk.Click
        priEsporta()
        'Visualizzo l'avvenuta esportazione
        If command IsNot Nothing AndAlso CType(command, ICommandExporter).OperationState <> enImpExpOperationState.Aborted Then
            If BaseApp.Current.EventMan.Generate(2601, txtFileName.Text) Then
                BaseApp.Current.EventMan.Display()
            End If
        End If
    End Sub

    Private Sub buCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buCancel.Click
        ' Cancel acts only while the command is in the Saving state, and clicks at any other time
        ' are ignored.
        If command Is Nothing OrElse _
        CType(command, ICommandExporter).OperationState <> enImpExpOperationState.Saving Then Return

        'abortisco
        command.Canceled = True
        ' Both the Canceled flag and the Aborted state are set; the DoEvents calls in the event
        ' handlers are what let this click run while priEsporta is looping.
        CType(command, ICommandExporter).OperationState = enImpExpOperationState.Aborted
    End Sub

    Private Sub buHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buHelp.Click
        ' Help is shown using the file set on hlpProv in the constructor and the keyword for this
        ' form.
        Help.ShowHelp(Me, hlpProv.HelpNamespace, hlpProv.GetHelpKeyword(Me))
    End Sub


    Public Sub New()

        InitializeComponent()

        'Stile Jallavik
        BaseApp.Current.ApplyStyle(Me)

        'icone
        grdPreview.SmallImageList = absIconManager.Current.Library(enIconSize.Small)
        grdPreview.AllowWordWrap = False

        ' The current user's setting is used; when it is null or empty, the system user's value is
        ' used instead.
        sSystemConfigValue = If(String.IsNullOrEmpty(clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config")), _
            clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config"), clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config"))

        'Ricerco anche nelle configurazioni degli utenti
        'Imposto l'helpProvider
        hlpProv.HelpNamespace = BaseApp.HelpFile

        '-- Filtro per Jallavik.
        diaSave.Filter = BaseApp.Current.GetDialogFilter("PUB")

        ' Translated once here and used as the format string in the progress handler.
        sStatus = BaseApp.GetString("Esportazione elementi in corso ({0}%)...")

        'Aggiungo l'estensione.
        diaSave.AddExtension = True
        'Imposto il filtro a quello dei sorgenti.
        diaSave.FilterIndex = 1
        'Imposto il filename
        diaSave.FileName = BaseApp.GetDefaultFileName(BaseApp.GetString("Macchine"), " ")

        'Carico le table extra nel caso di export completo
        lisSubTabelle.Add("norPericolo")
        ' Five optional tables are preselected, so unless the user changes them in the sub-table
        ' dialog, formats 1 and 2 also export every optional table.
        lisSubTabelle.Add("norCartello")
        lisSubTabelle.Add("Norma")
        lisSubTabelle.Add("fraBLOB")

        lisSubTabelle.Add("AziendaLogo")

        ' The factory is built from the application directory only if it is not already set.
        If factory Is Nothing Then
            factory = New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)
        End If


    End Sub
    Private Sub frmExportMacchina_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The configuration button appears only when the setting found in the constructor is "ALL"
        ' or "EXP".
        If sSystemConfigValue = "ALL" Or sSystemConfigValue = "EXP" Then
            buExportConfig.Visible = True
        End If

        priLoadMacchine()
    End Sub

    ''' <summary>
    ''' Holds the GUIDs of ticked machines without duplicates and sets the item count and the loop
    ''' in priEsporta.
    ''' </summary>
    Private lisMacchineSel As New List(Of Guid)
    Private Sub grdPreview_CheckStatePutting(sender As Object, e As Framework.UI.DataListViewCheckStateEventArgs) Handles grdPreview.CheckStatePutting
        ' Indeterminate is turned into Unchecked, so a row is only ever selected or not.
        If e.CheckValue = CheckState.Indeterminate Then
            e.CheckValue = CheckState.Unchecked
        End If
        If Not e.RowObject Is Nothing AndAlso TypeOf (e.RowObject) Is DataRowView Then
            Dim drv As DataRowView = CType(e.RowObject, DataRowView)
            Select Case e.CheckValue
                Case CheckState.Checked
                    Dim idMac As Guid = CType(drv("GUID"), Guid)
                    If Not lisMacchineSel.Contains(idMac) Then
                        lisMacchineSel.Add(idMac)
                        ' SetModified makes the row match the ModifiedCurrent filter used in
                        ' priEsporta.
                        drv.Row.SetModified()
                    End If
                Case CheckState.Unchecked
                    Dim idMac As Guid = CType(drv("GUID"), Guid)
                    If lisMacchineSel.Contains(idMac) Then
                        lisMacchineSel.Remove(idMac)
                        '-- Check Possibili Errori
                        drv.Row.RejectChanges()
                    End If
            End Select
            ' OK needs at least one machine and a non-empty file name, so 0 machines or an empty
            ' path keep it disabled.
            buOk.Enabled = lisMacchineSel.Count > 0 And Not txtFileName.Text = String.Empty

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Hands the current table list to the sub-table dialog and takes the list back after it
    ''' closes.
    ''' </summary>
    Private Sub buSubExpChoose_Click(sender As Object, e As System.EventArgs) Handles buSubExpChoose.Click
        '-- Inizializzo.
        If fSub Is Nothing Then
            fSub = New frmSubExpImp
            fSub.SubTabelle = lisSubTabelle
            fSub.TitleWin = String.Format(fSub.TitleWin, BaseApp.GetString("Esportare").ToLower, BaseApp.GetString("Esportati su").ToLower)
        End If

        fSub.ShowDialog(Me)
        ' The list is read back however the dialog was closed.
        lisSubTabelle = fSub.SubTabelle
    End Sub

    Private Sub buExportConfig_Click(sender As Object, e As EventArgs) Handles buExportConfig.Click
        ' Filter expression matching configuration entries whose Dato contains "export:config" or
        ' "import:config".
        Dim strInstr As String = " Dato LIKE '%export:config%' OR Dato LIKE '%import:config%' "
        Dim arrConfigSystemTable As DataRow() = clUtente.SystemUser.EsportaConfigurazione(strInstr, DataViewRowState.None)

        Dim frmConfigExportUser As New frmSubExpImpAboutConfig
        frmConfigExportUser.Text = buExportConfig.Text
        frmConfigExportUser.TitleWin = String.Format(frmConfigExportUser.TitleWin, buExportConfig.Text,
                                                    BaseApp.GetString("Esportare").ToLower, BaseApp.GetString("Esportati su").ToLower)

        ' System rows go to GlobalScope, and rows whose trimmed Dato or Valore is empty are
        ' skipped.
        If Not arrConfigSystemTable Is Nothing AndAlso arrConfigSystemTable.Length > 0 Then
            For Each driSystem As DataRow In arrConfigSystemTable
                Dim strDato As String = If(driSystem.IsNull("Dato"), String.Empty, driSystem("Dato").ToString.Trim)
                Dim strValore As String = If(driSystem.IsNull("Valore"), String.Empty, driSystem("Valore").ToString.Trim)

                If Not String.IsNullOrEmpty(strDato) AndAlso Not String.IsNullOrEmpty(strValore) Then
                    frmConfigExportUser.GlobalScope.Add(strDato, strValore)
                End If
            Next driSystem
        End If

        ' The current user's matching rows are handled the same way but go to UserScope.
        Dim arrConfigUserTable As DataRow() = clUtente.CurrentUser.EsportaConfigurazione(strInstr, DataViewRowState.None)

        If Not arrConfigUserTable Is Nothing AndAlso arrConfigUserTable.Length > 0 Then
            For Each driUser As DataRow In arrConfigUserTable
                Dim strDato As String = If(driUser.IsNull("Dato"), String.Empty, driUser("Dato").ToString.Trim)
                Dim strValore As String = If(driUser.IsNull("Valore"), String.Empty, driUser("Valore").ToString.Trim)

                If Not String.IsNullOrEmpty(strDato) AndAlso Not String.IsNullOrEmpty(strValore) Then
                    frmConfigExportUser.UserScope.Add(strDato, strValore)
                End If
            Next driUser
        End If

        'Carico le impostazioni standard
        If frmConfigExportUser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The selection replaces dicExportConfig only on OK, and it reaches the export only if
            ' no command has been built yet.
            dicExportConfig = frmConfigExportUser.SelectedScope
        End If
        ' The dialog is disposed once its result has been read, whatever the outcome.
        frmConfigExportUser.Dispose()
    End Sub

End Class
