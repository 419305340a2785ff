' Lets the user pick one standard or checklist row from a preview grid, choose a target file and
' format, and export that row through a data-object command. On load, a sync command fills a
' shared dataset. The grid is filtered by the selected tab on the Tipo column, and also on SYS
' unless the system config value is "EXP" or "ALL". Clicking OK runs priEsporta, which obtains the
' command from priCreateCommand according to the save dialog's filter index and executes it. The
' command's state, progress and exception events then drive the labels and progress bar, and an
' optional configuration dictionary chosen in a sub-dialog is copied into the command when it is
' built.
Imports Jallavik.Framework
Imports Jallavik.Framework.UI
Imports Jallavik.DataObjects
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Core.Export.ePUB
Imports Jallavik.Framework.UI.Tabs

''' <summary>
''' Implements App.IAppWinStyle, exposing panTitolo through TitleControls.
''' </summary>
Public Class frmExportNorma
    Implements App.IAppWinStyle

    ''' <summary>
    ''' Created in the constructor only when still Nothing; used both to fill the preview dataset
    ''' and to create the export data object.
    ''' </summary>
    Protected factory As Library.DataObjectFactory
    ''' <summary>
    ''' Passed to factory.Create, used as the grid's table name and appended to "Export" to name the
    ''' command.
    ''' </summary>
    Private sOggetto As String = "Norma"
    ''' <summary>
    ''' Shared by the event handlers, buOk_Click and buCancel_Click; Nothing until the first export
    ''' builds it.
    ''' </summary>
    Private command As Library.DataObjectCommand = Nothing
    ''' <summary>
    ''' Preview data filled once in Load; each export hands the command a fresh dataset instead.
    ''' </summary>
    Private dsCEM As New Datasets.cemfuDataSet
    ''' <summary>
    ''' Nothing until the configuration dialog closes with OK; its entries are copied into
    ''' ExportConfig only when a command is built.
    ''' </summary>
    Private dicExportConfig As Dictionary(Of String, String)
    ''' <summary>
    ''' Set in the constructor; "EXP" or "ALL" shows the configuration button and lifts the SYS
    ''' filter.
    ''' </summary>
    Private sSystemConfigValue As String = String.Empty
    ''' <summary>
    ''' Format string whose {0} receives the global progress percentage.
    ''' </summary>
    Private sStatus As String = String.Empty

#Region " Private Methods "

    ''' <summary>
    ''' Logs event 2602 with the target file, then sets the command's state, if there is a command,
    ''' to Abort. That way the success message in buOk_Click is skipped.
    ''' </summary>
    Private Sub command_ExceptionThrown(ByVal sender As Library.DataObjectCommand, ByVal e As Library.ExceptionThrownEventArgs)

        ' Genera eccezione
        App.BaseApp.Current.EventMan.Generate(2602, e.Exception, txtFileName.Text)

        ' Visualizza eccezione
        App.BaseApp.Current.EventMan.Display()

        ' Annulla comando, se creato
        If sender IsNot Nothing Then DirectCast(sender, Library.ICommandExporter).OperationState = enImpExpOperationState.Abort

    End Sub

    ''' <summary>
    ''' Check and Save write to the file label, the other states to the progress label. DoEvents
    ''' before and after lets the labels repaint while the export runs inside the click handler.
    ''' </summary>
    Private Sub command_OperationStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Refresh UI
        Application.DoEvents()

        ' Imposta messaggio eseguito
        Select Case DirectCast(sender, Library.ICommandExporter).OperationState

            ' The abort event is displayed only when Generate returns True.
            Case Library.enImpExpOperationState.Abort

                ' Aggiorna label progresso
                labProgresso.Text = App.BaseApp.GetString("Operazione di esportazione annullata.")

                ' Genera eccezione
                If App.BaseApp.Current.EventMan.Generate(2604) Then

                    ' Visualizza eccezione
                    App.BaseApp.Current.EventMan.Display()

                End If

            Case Library.enImpExpOperationState.Check

                ' Aggiorna label progresso
                labFileError.Text = App.BaseApp.GetString("Controllo validità del file...")

            Case Library.enImpExpOperationState.IsCompleted

                ' Aggiorna label progresso
                labProgresso.Text = App.BaseApp.GetString("Esportazione effettuata con successo.")

            Case Library.enImpExpOperationState.Load

                ' Aggiorna label progresso
                labProgresso.Text = App.BaseApp.GetString("Esportazione elementi in corso...")

            Case Library.enImpExpOperationState.Save

                ' Aggiorna label progresso
                labFileError.Text = App.BaseApp.GetString("Salvataggio del file...")

            ' Start resets both labels to their initial prompts.
            Case Library.enImpExpOperationState.Start

                ' Aggiorna label progresso
                labProgresso.Text = App.BaseApp.GetString("Scegli una norma o check list per iniziare l'esportazione.")

                ' Aggiorna label progresso
                labFileError.Text = App.BaseApp.GetString("Nessun file selezionato.")

        End Select

        ' Refresh UI
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Reads GlobalProgress from the command field rather than the sender; a value of 45 gives the
    ''' text with "(45%)" and sets the bar to 45, so the value must stay inside the bar's range.
    ''' </summary>
    Private Sub command_progress_ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Refresh UI
        Application.DoEvents()

        ' Aggiorna progresso
        labProgresso.Text = String.Format(sStatus, command.Progress.GlobalProgress)
        proProgresso.Value = command.Progress.GlobalProgress

        ' Refresh UI
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' The first tab and any unknown tab exclude Tipo 'CKL', the second keeps only 'CKL'. Without
    ''' "EXP" or "ALL" the second tab yields " ( Tipo = 'CKL' )  AND ( ( SYS = 0 ) or ( SYS IS NULL
    ''' ) ) ".
    ''' </summary>
    Public Function GetFilter(ByVal pg As TabStripButton) As String

        Dim sFiltro As String = String.Empty
        Select Case pg.Name

            Case pag01.Name
                sFiltro = " ( Tipo <> 'CKL' ) "

            Case pag02.Name
                sFiltro = " ( Tipo = 'CKL' ) "

            Case Else
                sFiltro = " ( Tipo <> 'CKL' ) "

        End Select

        If Not sSystemConfigValue = "EXP" And Not sSystemConfigValue = "ALL" Then sFiltro += " AND ( ( SYS = 0 ) or ( SYS IS NULL ) ) "

        Return sFiltro

    End Function

    ''' <summary>
    ''' Used at load and on every tab change, so the filter always follows the selected tab.
    ''' </summary>
    Public Function GetFilter() As String

        Return GetFilter(tabFiltro.SelectedTab)

    End Function

    ''' <summary>
    ''' OK is disabled for the run and re-enabled in Finally, even after a failure.
    ''' </summary>
    Private Sub priEsporta()

        Try

            buOk.Enabled = False

            Dim gGUID As Guid = Guid.Empty
            If grdPreview.SelectedIndex >= 0 Then gGUID = grdPreview.SelectedGUID

            ' With no selected row, or an empty GUID, nothing is created or executed.
            If gGUID <> Guid.Empty Then

                ' Crea oggetto ed esegui fill sincronizzazione norme
                Dim dataObject As Library.IDataObject(Of DataSet) = factory.Create(sOggetto)

                ' Crea comando
                Dim ds As New Datasets.cemfuDataSet
                ' A command is built only while the field is Nothing; otherwise the existing one,
                ' with the file name, GUID and dataset it was built with, is executed.
                priCreateCommand(gGUID, ds)

                ' Esegui export
                dataObject.Execute(ds, command)

            End If

        Catch ex As Exception
            ' Reported as the command's own exceptions are, so buOk_Click shows no success.
            command_ExceptionThrown(command, New Library.ExceptionThrownEventArgs(ex))
        Finally
            buOk.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Index 1 or 2 builds an import/export command that also carries the related tables; index 3
    ''' builds the EPUB command. Both branches wire state, exception and progress events to this
    ''' form, progress exceptions included, and copy the configuration key by key. Any other index
    ''' leaves the field unchanged.
    ''' </summary>
    Private Sub priCreateCommand(ByVal gGUIDNorma As Guid, ByVal dsExternal As DataSet)

        ' Crea comando
        If command Is Nothing Then


            ' Crea comando
            Select Case diaSave.FilterIndex

                Case 1, 2   ' CEM, XML

                    command = New Library.DataObjectCommandImpExp("Export" & sOggetto, gGUIDNorma, sOggetto, "Requisito", "Statistiche", "relRTFAllegato", "fraBLOB")

                    Dim cmdImpExp As Library.DataObjectCommandImpExp = command
                    AddHandler cmdImpExp.OperationStateChanged, AddressOf command_OperationStateChanged
                    AddHandler cmdImpExp.ExceptionThrown, AddressOf command_ExceptionThrown
                    cmdImpExp.FileName = txtFileName.Text
                    cmdImpExp.dsExternal = dsExternal
                    AddHandler cmdImpExp.Progress.ExceptionThrown, AddressOf command_ExceptionThrown
                    AddHandler cmdImpExp.Progress.ProgressChanged, AddressOf command_progress_ProgressChanged

                    ' Only the first filter entry compresses; index 2 writes plain XML.
                    cmdImpExp.isCompress = diaSave.FilterIndex = 1

                    ' A Nothing or empty dictionary leaves the command's configuration untouched.
                    If dicExportConfig IsNot Nothing AndAlso dicExportConfig.Count > 0 Then
                        For Each key As String In dicExportConfig.Keys
                            cmdImpExp.ExportConfig(key) = dicExportConfig(key)
                        Next

                    End If

                Case 3   ' EPUB

                    command = New commandEPUBNorma("Export" & sOggetto, gGUIDNorma, sOggetto, "Statistiche")

                    Dim cmdEPUB As commandEPUBNorma = command
                    AddHandler cmdEPUB.OperationStateChanged, AddressOf command_OperationStateChanged
                    AddHandler cmdEPUB.ExceptionThrown, AddressOf command_ExceptionThrown
                    cmdEPUB.FileName = txtFileName.Text
                    cmdEPUB.dsExternal = dsExternal
                    AddHandler cmdEPUB.Progress.ExceptionThrown, AddressOf command_ExceptionThrown
                    AddHandler cmdEPUB.Progress.ProgressChanged, AddressOf command_progress_ProgressChanged

                    If dicExportConfig IsNot Nothing AndAlso dicExportConfig.Count > 0 Then
                        For Each key As String In dicExportConfig.Keys
                            cmdEPUB.ExportConfig(key) = dicExportConfig(key)
                        Next

                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' For an unknown tab both type names stay empty, so every text gets an empty placeholder.
    ''' </summary>
    Private Sub priFilterChanged()

        Dim sTipoSingolo = String.Empty
        Dim sTipoPlurale = String.Empty

        Select Case tabFiltro.SelectedTab.Name

            Case pag01.Name
                sTipoSingolo = App.BaseApp.GetString("Norma")
                sTipoPlurale = App.BaseApp.GetString("Norme")

            Case pag02.Name
                sTipoSingolo = App.BaseApp.GetString("Check List")
                sTipoPlurale = App.BaseApp.GetString("Check Lists")

        End Select

        labJunk.Text = String.Format(App.BaseApp.GetString("Esportazione {0} su file di scambio (.CEM, .XML, .EPUB)."), sTipoPlurale.ToLowerInvariant) & vbNewLine & _
                       String.Format(App.BaseApp.GetString("Seleziona una {0} da esportare, quindi fai click sul pulsante 'Esporta'."), sTipoSingolo.ToLowerInvariant)
        labPreview.Text = String.Format(App.BaseApp.GetString("Seleziona la {0} da esportare:"), sTipoSingolo.ToLowerInvariant)
        labProgresso.Text = String.Format(App.BaseApp.GetString("Scegli una {0} da esportare."), sTipoSingolo.ToLowerInvariant)
        grdPreview.EmptyListMsg = String.Format(App.BaseApp.GetString("Nessuna {0} esportabile"), sTipoSingolo.ToLowerInvariant)
        ' The default file name follows the singular type, so switching tabs replaces any name
        ' typed into the dialog earlier.
        diaSave.FileName = App.BaseApp.GetDefaultFileName(sTipoSingolo, " ")

    End Sub

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Cancelling the dialog or returning an empty name leaves the path and the OK button
    ''' unchanged; otherwise OK also needs a selected row.
    ''' </summary>
    Private Sub buBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buBrowse.Click

        If diaSave.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If Not String.IsNullOrEmpty(diaSave.FileName) Then
                txtFileName.Text = diaSave.FileName
                buOk.Enabled = grdPreview.SelectedIndex >= 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Success event 2601 is shown only when a command exists, was not set to Abort by a cancel or
    ''' by command_ExceptionThrown, and Generate returns True.
    ''' </summary>
    Private Sub buOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buOk.Click

        priEsporta()
        If command IsNot Nothing AndAlso command.OperationState <> enImpExpOperationState.Abort AndAlso App.BaseApp.Current.EventMan.Generate(2601, txtFileName.Text) Then
            App.BaseApp.Current.EventMan.Display()
        End If

    End Sub

    ''' <summary>
    ''' The click is processed during an export because the progress handlers call DoEvents. It acts
    ''' only in the Load state, setting both the cancel flag and Abort, which buOk_Click checks.
    ''' </summary>
    Private Sub buCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buCancel.Click

        If command IsNot Nothing AndAlso command.OperationState = enImpExpOperationState.Load Then
            command.Canceled = True
            command.OperationState = enImpExpOperationState.Abort
        End If

    End Sub

    Private Sub buHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buHelp.Click
        ' The keyword comes from the help provider for this form.
        Help.ShowHelp(Me, hlpProv.HelpNamespace, hlpProv.GetHelpKeyword(Me))
    End Sub

    ''' <summary>
    ''' The sync command carries no GUID, so the fill is not tied to one record.
    ''' </summary>
    Private Sub frmExportNorma_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If sSystemConfigValue = "ALL" Or sSystemConfigValue = "EXP" Then
            buExportConfig.Visible = True
        End If

        Dim sync As Library.IDataObject(Of DataSet) = factory.Create(sOggetto)
        sync.Fill(dsCEM, New Library.DataObjectCommand("SyncNorme", Nothing, "Norma"))

        grdPreview.ColumnCheckVisible = False
        grdPreview.ColumnRadioVisible = True
        grdPreview.ColumnIconVisible = True

        ' The filter and data source are applied only when the saved layout loads; otherwise the
        ' grid stays unbound.
        If Me.grdPreview.LoadLayout("NORMA.MAN", True) Then
            Me.grdPreview.BindingSourceInstance.Filter = GetFilter()
            grdPreview.SetDataSource(dsCEM, "Norma")
        End If

        ' Clearing the selection keeps OK disabled until the user picks a row.
        grdPreview.SelectedIndex = -1

    End Sub

    Private Sub grdPreview_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPreview.SelectedIndexChanged

        ' Needs both a selected row and a non-blank path; And evaluates both operands.
        Me.buOk.Enabled = (grdPreview.SelectedIndex <> -1) And Not String.IsNullOrEmpty(txtFileName.Text.Trim)

    End Sub

    Private Sub tabFiltro_SelectedTabChanged(ByVal sender As Object, ByVal e As Tabs.SelectedTabChangedEventArgs) Handles tabFiltro.SelectedTabChanged

        ' The filter is applied before the texts are refreshed.
        grdPreview.BindingSourceFilter = GetFilter()
        priFilterChanged()

    End Sub

    ''' <summary>
    ''' Collects config rows whose Dato contains "export:config" or "import:config", taking the
    ''' system user's rows as the global scope and the current user's as the user scope. Rows with a
    ''' null or blank name or value are skipped. A choice made here affects only a command not yet
    ''' built.
    ''' </summary>
    Private Sub buExportConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buExportConfig.Click

        Dim sFiltroConfig As String = " Dato LIKE '%export:config%' OR Dato LIKE '%import:config%' "
        Dim drsGlobalScope As DataRow() = Users.clUtente.SystemUser.EsportaConfigurazione(sFiltroConfig, DataViewRowState.None)

        Dim dlg As New frmSubExpImpAboutConfig
        dlg.Text = buExportConfig.Text
        ' TitleWin acts as a format string taking the button text and two lowercased verbs.
        dlg.TitleWin = String.Format(dlg.TitleWin, buExportConfig.Text, App.BaseApp.GetString("Esportare").ToLower, App.BaseApp.GetString("Esportati su").ToLower)


        If drsGlobalScope IsNot Nothing AndAlso drsGlobalScope.Length > 0 Then

            For Each drConfig As DataRow In drsGlobalScope

                Dim sDato As String = If(drConfig.IsNull("Dato"), String.Empty, drConfig("Dato").ToString.Trim)
                Dim sValore As String = If(drConfig.IsNull("Valore"), String.Empty, drConfig("Valore").ToString.Trim)

                If Not String.IsNullOrEmpty(sDato) AndAlso Not String.IsNullOrEmpty(sValore) Then
                    dlg.GlobalScope.Add(sDato, sValore)
                End If

            Next

        End If

        Dim drsUserScope As DataRow() = Users.clUtente.CurrentUser.EsportaConfigurazione(sFiltroConfig, DataViewRowState.None)

        If drsUserScope IsNot Nothing AndAlso drsUserScope.Length > 0 Then

            For Each drConfig As DataRow In drsUserScope

                Dim sDato As String = If(drConfig.IsNull("Dato"), String.Empty, drConfig("Dato").ToString.Trim)
                Dim sValore As String = If(drConfig.IsNull("Valore"), String.Empty, drConfig("Valore").ToString.Trim)

                If Not String.IsNullOrEmpty(sDato) AndAlso Not String.IsNullOrEmpty(sValore) Then
                    dlg.UserScope.Add(sDato, sValore)
                End If

            Next

        End If


        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            ' Keeps the dialog's SelectedScope object, read before the dialog is disposed.
            dicExportConfig = dlg.SelectedScope

        End If
        dlg.Dispose()

    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Reads the config value, sets up the dialog and creates the factory when none is set.
    ''' </summary>
    Public Sub New()

        ' Inizializza UI
        Me.InitializeComponent()
        App.BaseApp.Current.ApplyStyle(Me)

        ' Preview
        Me.grdPreview.SmallImageList = UI.Icons.absIconManager.Current.Library(UI.Icons.enIconSize.Small16)
        Me.grdPreview.AllowWordWrap = False

        ' If the current user's value is empty, the system user's value is used; otherwise the
        ' current user's wins.
        Me.sSystemConfigValue = If(String.IsNullOrEmpty(Users.clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config")), Users.clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config"), Users.clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config"))

        'aiuto
        Me.hlpProv.HelpNamespace = App.BaseApp.HelpFile

        ' Filtri
        diaSave.Filter = App.BaseApp.Current.GetDialogFilter("PUB")
        sStatus = App.BaseApp.GetString("Esportazione elementi in corso ({0}%)...")

        ' Inizializza componenti
        diaSave.AddExtension = True
        ' Index 1 selects the compressed import/export branch of priCreateCommand by default.
        diaSave.FilterIndex = 1
        diaSave.FileName = App.BaseApp.GetDefaultFileName(App.BaseApp.GetString("Norma"), " ")

        If factory Is Nothing Then
            factory = New Library.DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)
        End If

    End Sub

#End Region

#Region " Implements "

    Public ReadOnly Property TitleControls() As System.Windows.Forms.Control() Implements App.IAppWinStyle.TitleControls
        Get
            ' Builds a new one-element array on each call.
            Return New Control() {panTitolo}
        End Get
    End Property

#End Region

End Class
