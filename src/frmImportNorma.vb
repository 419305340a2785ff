' A WinForms dialog that previews a norm file and imports the chosen norm, then its images and
' attachments, through an import/export command supplied by the caller. The constructor attaches
' handlers to the command's exception, state, feedback and progress events, and FormClosed
' detaches them; those handlers update the labels and progress bar. Browsing sets compression from
' the filter index and runs priPreview, which loads and version-checks the file and fills the
' grid. A grid selection enables OK, which runs priImporta synchronously on the UI thread and then
' closes the dialog with OK. Messages stored under ImportConfig keys are shown as read-only
' dialogs after the version check and at the start and end of the import.
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Icons
Imports Jallavik.Macchine.Datasets
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Core

Public Class frmImportNorma
    Implements Jallavik.Framework.App.IAppWinStyle

    ''' <summary>
    ''' Source of the data objects "Norma", "fraBLOB" and "relRTFAllegato" that priImporta executes;
    ''' it is built in the constructor only when still Nothing.
    ''' </summary>
    Protected factory As DataObjectFactory
    ''' <summary>
    ''' Read once in the constructor, from the current user's configuration or else the system
    ''' user's; Load shows buImportConfig only when it is "ALL" or "IMP".
    ''' </summary>
    Private sSystemConfigValue As String = String.Empty

    ''' <summary>
    ''' Format string with a {0} placeholder that receives GlobalProgress while the command is in
    ''' the Execute state.
    ''' </summary>
    Private sStatus As String = String.Empty

    ''' <summary>
    ''' Created lazily by DataSource and disposed on FormClosed, so any access after closing builds
    ''' a new empty dataset.
    ''' </summary>
    Private dsDataSource As cemfuDataSet
    ''' <summary>
    ''' Supplied by the caller; the form attaches handlers to it and must detach them on close.
    ''' </summary>
    Private cmdInternalCommand As DataObjectCommandImpExp
    Sub New(ByVal refCommand As DataObjectCommandImpExp)

        ' This call is required by the designer.
        InitializeComponent()

        'new code with theme
        Framework.App.BaseApp.Current.ApplyStyle(Me)

        'legge dalla configurazione di sistema se stato disattivato imp dalla gui
        sSystemConfigValue = If(String.IsNullOrEmpty(Framework.Users.clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config")),
                                Framework.Users.clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config"),
                                Framework.Users.clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config"))

        ' Stored before the handlers are attached, because InternalCommand just returns this
        ' field.
        cmdInternalCommand = refCommand

        ' Exceptions from the command and from its Progress object go to the same handler, which
        ' stops the import.
        AddHandler InternalCommand.ExceptionThrown, New ExceptionThrownEventHandler(Of ExceptionThrownEventArgs)(AddressOf command_ExceptionThrown)
        AddHandler InternalCommand.OperationStateChanged, AddressOf command_OperationStateChanged
        AddHandler InternalCommand.RequestUserFeedBack, AddressOf command_RequestUserFeedBack

        AddHandler InternalCommand.Progress.ExceptionThrown, New ExceptionThrownEventHandler(Of ExceptionThrownEventArgs)(AddressOf command_ExceptionThrown)
        AddHandler InternalCommand.Progress.ProgressChanged, AddressOf command_progress_ProgressChanged

        ' Compressed by default, matching FilterIndex 1 set below; buBrowse_Click recomputes it
        ' from the chosen filter.
        InternalCommand.isCompress = True

        grdPreview.SmallImageList = absIconManager.Current.Library(enIconSize.Small)
        grdPreview.AllowWordWrap = False

        hlpProv.HelpNamespace = BaseApp.HelpFile

        diaOpen.Filter = Framework.App.BaseApp.Current.GetDialogFilter("CEM")

        sStatus = BaseApp.GetString("Importazione elementi in corso ({0}%)...")

        diaOpen.FilterIndex = 1
        diaOpen.AddExtension = True

        diaOpen.FileName = String.Empty

        ' Named "cemfu" and rooted at the application directory.
        If factory Is Nothing Then factory = New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)

    End Sub

    ''' <summary>
    ''' Logs event 2702 with the exception and the current file name, shows it, then sets
    ''' ImportStopped so buOk_Click does not report success.
    ''' </summary>
    Private Sub command_ExceptionThrown(ByVal sender As DataObjectCommand, ByVal e As ExceptionThrownEventArgs)

        BaseApp.Current.EventMan.Generate(2702, e.Exception, InternalCommand.FileName)
        BaseApp.Current.EventMan.Display()

        InternalCommand.OperationState = enImpExpOperationState.ImportStopped
    End Sub
    Private Sub command_OperationStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The import runs on the UI thread, so DoEvents lets the labels repaint and lets a Cancel
        ' click be handled while the command is in Execute.
        Windows.Forms.Application.DoEvents()

        Select Case InternalCommand.OperationState
            Case enImpExpOperationState.ImportStopped
                labProgresso.Text = BaseApp.GetString("Operazione di importazione annullata.")
                ' The cancel notice 2704 is displayed only when Generate returns True.
                If BaseApp.Current.EventMan.Generate(2704) Then BaseApp.Current.EventMan.Display()
            Case enImpExpOperationState.LoadSchema
                labFileError.Text = BaseApp.GetString("Controllo validità del file...")
            Case enImpExpOperationState.Completed
                ' IsSimulation is set by cheSimulation, so the completion text tells a real import
                ' from a simulated one.
                If Not InternalCommand.IsSimulation Then
                    labProgresso.Text = BaseApp.GetString("Importazione effettuata con successo.")
                Else
                    labProgresso.Text = BaseApp.GetString("La simulazione dell'importazione è stata completata con successo.")
                End If
            Case enImpExpOperationState.Execute
                labProgresso.Text = BaseApp.GetString("Importazione elementi in corso...")
            Case enImpExpOperationState.BeforeExecute
                labFileError.Text = BaseApp.GetString("Caricamento del file...")
            Case enImpExpOperationState.Idle
                labProgresso.Text = BaseApp.GetString("Scegli un file per iniziare l'importazione.")
                labFileError.Text = BaseApp.GetString("Nessun file selezionato.")
        End Select

        Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub command_progress_ProgressChanged(ByVal sender As Object, ByVal e As EventArgs)
        Windows.Forms.Application.DoEvents()

        ' se si procede all'esportazione degli elementi si aggiorna lo status in base alla % fattaqueste
        If InternalCommand.OperationState = enImpExpOperationState.Execute Then
            ' The percentage label is refreshed only during Execute; other states keep the text
            ' set by command_OperationStateChanged.
            labProgresso.Text = String.Format(sStatus, InternalCommand.Progress.GlobalProgress)
        End If
        ' Fix truncates before the conversion, so a progress of 42.7 shows 42 on the bar rather
        ' than rounding up to 43.
        proProgresso.Value = CInt(Fix(InternalCommand.Progress.GlobalProgress))

        Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub command_RequestUserFeedBack(ByVal sender As Object, ByVal e As RequestUserFeedBackEventArgs)
        ' The same frmImportMessage instance is reused for every request, preloaded with the
        ' current choice and with the external and database data being compared.
        FormMessage.UserFeedback = e.UserFeedBack
        FormMessage.Init(e.ExternalData, e.DatabaseData)
        ' On OK the skip flag and the choice go back through the event args; any other result
        ' stops the import and sets Canceled, which priImporta checks before images and
        ' attachments.
        If FormMessage.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            e.SkipFeedBack = FormMessage.SkipWindows
            e.UserFeedBack = FormMessage.UserFeedback
        Else
            InternalCommand.OperationState = enImpExpOperationState.ImportStopped
            'serve per intercettare il cancel dentro il feedback 
            InternalCommand.Canceled = True
            Return
        End If

    End Sub

    Public ReadOnly Property DataSource() As cemfuDataSet
        Get
            If dsDataSource Is Nothing Then dsDataSource = New cemfuDataSet()
            Return dsDataSource
        End Get
    End Property

    Public ReadOnly Property InternalCommand() As DataObjectCommandImpExp
        Get
            Return cmdInternalCommand
        End Get
    End Property

    Private frmMessage As frmImportMessage
    Protected ReadOnly Property FormMessage() As frmImportMessage
        Get
            ' Created on the first feedback request and kept for the rest of the form's life.
            If frmMessage Is Nothing Then frmMessage = New frmImportMessage()
            Return frmMessage
        End Get
    End Property

    ''' <summary>
    ''' Resets the grid and both buttons, loads txtFileName into the command and checks its version
    ''' against DataSource; OK stays disabled until the user selects a grid row.
    ''' </summary>
    Private Sub priPreview()
        Try

            Me.buOk.Enabled = False
            Me.buImportConfig.Enabled = False
            grdPreview.SetDataSource(Nothing, String.Empty)
            grdPreview.Enabled = False
            grdPreview.SelectedIndex = -1

            ' A fresh external dataset for each preview keeps rows of a previously loaded file out
            ' of the grid and out of the import.
            InternalCommand.dsExternal = New cemfuDataSet
            InternalCommand.FileName = txtFileName.Text
            InternalCommand.isLoaded = False

            'SCEGLIERE UNA NORMA DA IMPORTARE:
            labPreview.Text = BaseApp.GetString("Scegliere una norma da importare:")

            ' Three outcomes each set labFileError: load failure, version failure, or success with
            ' the "Norma" table bound to the grid.
            If InternalCommand.LoadFile() Then
                If InternalCommand.CheckVersion(DataSource) Then

                    'caricato con successo
                    If Me.buImportConfig.Visible Then Me.buImportConfig.Enabled = True
                    grdPreview.SetDataSource(InternalCommand.dsExternal, "Norma")

                    If grdPreview.Items.Count > 0 Then
                        'IN TOTALE IL FILE CONTIENE {0} ELEMENTI.
                        grdPreview.Enabled = True
                        ' The total shown is the command's Progress.ItemCount, not the number of
                        ' grid rows.
                        labPreview.Text = String.Format(BaseApp.GetString("Scegliere una norma da importare. In totale il file contiene {0} elementi."), InternalCommand.Progress.ItemCount)

                        'IL FILE è VALIDO.
                        labFileError.Text = BaseApp.GetString("Il file è valido.")

                        'SCEGLIERE UNA NORMA DALL'ELENCO PER INIZIARE L'IMPORTAZIONE.
                        labProgresso.Text = BaseApp.GetString("Scegliere una norma dall'elenco per iniziare l'importazione.")

                    Else
                        'QUESTO FILE NON CONTIENE ALCUN NORMA.
                        labFileError.Text = BaseApp.GetString("Questo file non contiene alcuna norma.")
                        'SCEGLI UN FILE PER INIZIARE L'IMPORTAZIONE.
                        labProgresso.Text = BaseApp.GetString("Scegli un file per iniziare l'importazione.") 'più consono
                    End If

                    'APPLICA, GESTISCE UN MESSAGGIO A VIDEO DI ALERT
                    Me.priShowMessage("CEM464.import:config.CheckVersion.Message")

                Else
                    'IL FORMATO O LA VERSIONE DEL FILE NON è VALIDO.
                    labFileError.Text = BaseApp.GetString("Il formato o la versione del file non è valido.")
                End If
            Else
                'NON è STATO POSSIBILE CARICARE IL FILE
                labFileError.Text = BaseApp.GetString("Non è stato possibile caricare il file.")
            End If

            ' Skipped when an exception is thrown; the Catch only sets the label and leaves the
            ' buttons and grid disabled.
            proProgresso.Value = 0

        Catch ex As Exception
            'SI è VERIFICATA UN'ECCEZIONE NON PREVISTA.
            labFileError.Text = BaseApp.GetString("Si è verificata un'eccezione non prevista.")
        End Try
    End Sub

    ''' <summary>
    ''' The norm is imported first, then images (fraBLOB), then attachments (relRTFAllegato).
    ''' Exceptions are reported as the command's own ones, and the Finally block always runs: it
    ''' shows the closing message, re-enables OK and reloads the tree, even after a cancel or a
    ''' simulation.
    ''' </summary>
    Private Sub priImporta()

        Try

            ' Shown before the selection is checked, so it appears even when no norm ends up
            ' imported.
            Me.priShowMessage("CEM464.import:config.Execute.Message")

            'eseguo selezione
            Dim chvValue As Guid = Guid.Empty

            'controllo di posizione su oggetto grdPreview
            If (grdPreview.SelectedIndex >= 0) Then
                chvValue = grdPreview.SelectedGUID
            End If

            ' With no row selected the GUID stays Empty and nothing executes, but the Finally
            ' block still runs.
            If Not chvValue = Guid.Empty Then
                'dataobjectCommand
                InternalCommand.KeyValue = chvValue

                buOk.Enabled = False
                ' The norm step runs with KeyValue set to the selected row's GUID.
                Dim dobj As IDataObject(Of DataSet) = factory.Create("Norma")
                dobj.Execute(Me.DataSource, InternalCommand)

                'gestione immagine e allegati da importare
                If InternalCommand.dsExternal IsNot Nothing AndAlso
                    InternalCommand.dsExternal.Tables.Contains("fraBLOB") AndAlso
                    InternalCommand.dsExternal.Tables.Contains("relRTFAllegato") AndAlso
                    (InternalCommand.dsExternal.Tables("fraBLOB").Rows.Count > 0 OrElse
                    InternalCommand.dsExternal.Tables("relRTFAllegato").Rows.Count > 0) Then

                    ' Reached only when both tables exist and at least one has rows; each of the
                    ' two steps runs only if no cancel came from the feedback dialog or the Cancel
                    ' button.
                    If Not InternalCommand.Canceled Then
                        dobj = factory.Create("fraBLOB")

                        'cicla con relazione relNorma
                        InternalCommand.ChildTables.Clear()
                        ' ChildTables is cleared and rebuilt so each step lists only its own table
                        ' plus "Statistiche", and KeyValue is cleared, unlike the norm step.
                        InternalCommand.ChildTables.Add("fraBLOB")
                        InternalCommand.ChildTables.Add("Statistiche")

                        InternalCommand.KeyValue = Nothing
                        dobj.Execute(Me.DataSource, InternalCommand)
                    End If

                    If Not InternalCommand.Canceled Then
                        dobj = factory.Create("relRTFAllegato")

                        'cicla con relazione relNorma
                        InternalCommand.ChildTables.Clear()
                        InternalCommand.ChildTables.Add("relRTFAllegato")
                        InternalCommand.ChildTables.Add("Statistiche")

                        InternalCommand.KeyValue = Nothing
                        dobj.Execute(Me.DataSource, InternalCommand)
                    End If

                End If
            End If

        Catch ex As Exception
            ' ImportStopped is set there, so buOk_Click shows no success.
            command_ExceptionThrown(InternalCommand, New ExceptionThrownEventArgs(ex))
        Finally
            Me.priShowMessage("CEM464.import:config.Execute.Finally.Message")
            Me.buOk.Enabled = True
            WinManager.WinMan.Current.ReloadTree()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up sKey in the command's ImportConfig; nothing is shown when the command is Nothing or
    ''' the value is empty, otherwise a modal read-only dialog is shown and then disposed.
    ''' </summary>
    Private Sub priShowMessage(ByVal sKey As String)

        If InternalCommand Is Nothing Then Return
        Dim sInfo As String = InternalCommand.ImportConfig(sKey)
        If String.IsNullOrEmpty(sInfo) Then Return

        Dim msg As New frmMsgBoxExtraInfo
        msg.Info = sInfo
        msg.ReadOnlyInfo = True
        msg.ShowDialog(Me)
        msg.Dispose()

    End Sub


#Region "Ancora eventi"

    ''' <summary>
    ''' Disposes the dataset and detaches every handler attached in the constructor.
    ''' </summary>
    Private Sub frmImportNorma_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If dsDataSource IsNot Nothing Then
            dsDataSource.Dispose()
            dsDataSource = Nothing
        End If

        RemoveHandler InternalCommand.ExceptionThrown, AddressOf command_ExceptionThrown
        RemoveHandler InternalCommand.OperationStateChanged, AddressOf command_OperationStateChanged
        RemoveHandler InternalCommand.RequestUserFeedBack, AddressOf command_RequestUserFeedBack

        ' RemoveHandler with AddressOf builds a delegate equal to the one added through the
        ' explicit ExceptionThrownEventHandler constructor, so it detaches that handler.
        RemoveHandler InternalCommand.Progress.ExceptionThrown, AddressOf command_ExceptionThrown
        RemoveHandler InternalCommand.Progress.ProgressChanged, AddressOf command_progress_ProgressChanged
    End Sub

    Private Sub frmImportNorma_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' For any other value the button keeps its designer visibility; priPreview enables it only
        ' when it is visible.
        If (Me.sSystemConfigValue = "ALL" Or Me.sSystemConfigValue = "IMP") Then
            Me.buImportConfig.Visible = True
        End If

        grdPreview.ColumnCheckVisible = False
        grdPreview.ColumnRadioVisible = True
        grdPreview.ColumnIconVisible = True

        grdPreview.LoadLayout("NORMA.MAN", True)

    End Sub

    Private Sub buBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buBrowse.Click
        ' Cancelling the dialog or choosing an empty name keeps the previous file and its preview.
        If diaOpen.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso Not String.IsNullOrEmpty(diaOpen.FileName) Then
            txtFileName.Text = diaOpen.FileName

            ' FilterIndex is 1-based here: index 1 means a compressed file, any other index an
            ' uncompressed one.
            If diaOpen.FilterIndex = 1 Then
                'compress
                InternalCommand.isCompress = True
            Else
                InternalCommand.isCompress = False
            End If

            priPreview()
        End If
    End Sub

    ''' <summary>
    ''' The form's DialogResult OK is set here, after the import, so a modal dialog closes once this
    ''' handler returns (under Mono a button's own DialogResult closes it before).
    ''' </summary>
    Private Sub buOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buOk.Click

        ' priImporta catches its own exceptions, so the result is read from OperationState rather
        ' than from an exception.
        priImporta()
        ' A finished simulation is not ImportStopped, so it also raises event 2701.
        If Not InternalCommand.OperationState = enImpExpOperationState.ImportStopped Then
            If BaseApp.Current.EventMan.Generate(2701) Then BaseApp.Current.EventMan.Display()
        End If
        ' Set even after a stop or an empty selection, so the dialog always closes after an OK
        ' click.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub buCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buCancel.Click
        ' Outside Execute a click changes nothing on the command; Canceled makes priImporta skip
        ' the images and attachments steps.
        If InternalCommand.OperationState = enImpExpOperationState.Execute Then
            InternalCommand.Canceled = True
            InternalCommand.OperationState = enImpExpOperationState.ImportStopped
        End If
    End Sub

    Private Sub buHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buHelp.Click
        Windows.Forms.Help.ShowHelp(Me, hlpProv.HelpNamespace, hlpProv.GetHelpKeyword(Me))
    End Sub

    Private Sub grdPreview_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPreview.SelectedIndexChanged
        ' OK is enabled exactly while a row is selected; priImporta also disables it during the
        ' import and enables it again in its Finally block.
        buOk.Enabled = Not grdPreview.SelectedIndex = -1
    End Sub

    Private Sub cheSimulation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cheSimulation.CheckedChanged
        ' IsSimulation also decides which completion text command_OperationStateChanged shows.
        InternalCommand.IsSimulation = cheSimulation.Checked
        labAvvisoSimulato.Visible = InternalCommand.IsSimulation
        If InternalCommand.IsSimulation Then
            buOk.Text = BaseApp.GetString("&Simula")
        Else
            buOk.Text = BaseApp.GetString("&Importa")
        End If

    End Sub
    ''' <summary>
    ''' Collects the preset options from ImportConfig and the user's stored import and export
    ''' settings, shows them for selection, and writes the chosen pairs back into ImportConfig.
    ''' </summary>
    Private Sub buImportConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buImportConfig.Click
        If InternalCommand Is Nothing Then Return

        ' The "*" entry holds a comma-separated list of key names, each of which is then read as a
        ' key of its own.
        Dim sImportConfig As String = InternalCommand.ImportConfig("*")

        Dim msg As New frmSubExpImpAboutConfig
        msg.SetUnCheckAsStringEmpty = True
        msg.Text = Me.buImportConfig.Text
        msg.TitleWin = String.Format(msg.TitleWin, Me.buImportConfig.Text, BaseApp.GetString("Importare").ToLower, BaseApp.GetString("Importati da").ToLower)

        'def. opzione preimpostate definite nel system.config
        If Not String.IsNullOrEmpty(sImportConfig) Then
            ' A list such as "a,,b" splits into "a", "" and "b"; the empty entry and keys with
            ' empty values are skipped.
            Dim Keys() As String = sImportConfig.Split(CChar(","))
            For Each key As String In Keys
                If Not String.IsNullOrEmpty(key) Then
                    Dim value As String = InternalCommand.ImportConfig(key)
                    If Not String.IsNullOrEmpty(value) Then
                        msg.GlobalScope.Add(key, value)
                    End If
                End If
            Next
        End If

        'personalizzazione utente
        Dim sFilter As String = " Dato LIKE '%export:config%' OR Dato LIKE '%import:config%' "
        ' Only rows whose Dato contains "export:config" or "import:config" are returned by this
        ' filter.
        Dim drUtentiDati As DataRow() = Framework.Users.clUtente.CurrentUser.EsportaConfigurazione(sFilter, DataViewRowState.None)
        If Not drUtentiDati Is Nothing AndAlso drUtentiDati.Length > 0 Then
            For Each dr As DataRow In drUtentiDati
                ' Null fields become empty strings and values are trimmed, so rows with a blank
                ' key or value are left out of UserScope.
                Dim sDato As String = If(dr.IsNull("Dato"), String.Empty, dr("Dato").ToString.Trim)
                Dim sValore As String = If(dr.IsNull("Valore"), String.Empty, dr("Valore").ToString.Trim)

                If Not String.IsNullOrEmpty(sDato) AndAlso Not String.IsNullOrEmpty(sValore) Then
                    msg.UserScope.Add(sDato, sValore)
                End If

            Next
        End If

        ' Only OK writes the selected scope back; a cancel leaves ImportConfig unchanged.
        If msg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim dicScope As Generic.Dictionary(Of String, String) = msg.SelectedScope
            For Each key As String In dicScope.Keys
                InternalCommand.ImportConfig(key) = dicScope.Item(key)
            Next
        End If
        msg.Dispose()
    End Sub
#End Region

    Public ReadOnly Property TitleControls() As System.Windows.Forms.Control() Implements Framework.App.IAppWinStyle.TitleControls
        Get
            ' A one-element array holding panTitolo as the only title control used for styling.
            Dim ctr(0) As Control
            ctr(0) = panTitolo
            Return ctr
        End Get
    End Property

End Class
