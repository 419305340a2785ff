' Implements the handlers behind the main MDI window's File, View, Locale and Tool menus, and
' keeps its toolbar and status bar merged with the active child's bars. Each backup, restore,
' export and import command first runs the same authorization check against a numeric key. When
' the current user is not cleared, the command asks for another user's authorization instead.
' Imports require that no MDI child be open, offer to close the children through event 2703, and
' hand a DataObjectCommandImpExp to a modal import form, disposing both afterwards. The theme
' submenu is rebuilt from ThemeMan's list each time it opens, and a theme click stores the chosen
' name in the current user's configuration so the next opening checks that item.
Imports Jallavik.Framework
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Framework.UI

Imports Jallavik.Macchine.Core
Imports Jallavik.Macchine.Core.WinManager

Partial Public Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' reMerge merges into barMain the child control whose Name equals barMain.Name, so a child
    ''' form must give its bar that same Name for its items to appear here; mnuViewToolBar toggles
    ''' this bar's visibility.
    ''' </summary>
    Friend WithEvents barMain As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuViewToolBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewStatusBar As System.Windows.Forms.ToolStripMenuItem

#Region " Form Events "

    ''' <summary>
    ''' Runs whenever the active child changes, so the merged toolbar and status bar follow the form
    ''' in front; when ActiveMdiChild is Nothing, reMerge only reverts both bars.
    ''' </summary>
    Private Sub mdiMain_MdiChildActivate(sender As Object, e As System.EventArgs) Handles Me.MdiChildActivate

        'modifica righe caricate
        reMerge()

    End Sub

#Region " ToolStrip "

    ''' <summary>
    ''' Rebuilds the merge in a fixed order: revert both parent bars, look up by Name a control in
    ''' the active child matching each parent bar, merge it as source into that parent bar, then
    ''' send an empty string to the panInfo indicator.
    ''' </summary>
    Public Sub reMerge()

        ' Any exception other than the ArgumentNullException handled inline is caught and
        ' discarded below, so a failed merge leaves the bars in whatever state they had reached.
        Try
            ' Both bars are reverted before merging. Without this, the items of the previously
            ' active child would stay merged next to the new child's items.
            ' Mono throws ArgumentNullException for a bar nothing was merged into yet.
            Try : ToolStripManager.RevertMerge(Me.barMain) : Catch ex As ArgumentNullException : End Try
            Try : ToolStripManager.RevertMerge(Me.barStatus) : Catch ex As ArgumentNullException : End Try
            If ActiveMdiChild IsNot Nothing Then
                ' IndexOfKey returns -1 when no control of the child has that name, and the
                ' matching merge is then skipped.
                Dim nIndexMain As Integer = ActiveMdiChild.Controls.IndexOfKey(Me.barMain.Name)
                Dim nIndexStatus As Integer = ActiveMdiChild.Controls.IndexOfKey(Me.barStatus.Name)
                ' CType expects the found control to be a ToolStrip; a same-named control of
                ' another type throws, the outer Catch swallows it, and the status bar merge after
                ' it is skipped as well.
                If nIndexMain >= 0 Then ToolStripManager.Merge(CType(ActiveMdiChild.Controls(nIndexMain), ToolStrip), Me.barMain)
                If nIndexStatus >= 0 Then ToolStripManager.Merge(CType(ActiveMdiChild.Controls(nIndexStatus), ToolStrip), Me.barStatus)
            End If
            ' Runs only if both merges above completed without an exception.
            App.BaseApp.Current.EventMan.Indicate("panInfo", String.Empty)
        Catch ex As Exception

        End Try

    End Sub

#End Region

    Private Sub pan_eOpenForm(ByVal sender As Object, ByVal e As Jallavik.Macchine.Core.WinManager.OpenFormEventArgs)
        WinMan.Current.Open(e)
    End Sub

    ''' <summary>
    ''' An empty sGUID means the general home page, and iPagina is then ignored; otherwise the
    ''' string is parsed into a Guid, which throws FormatException if it is not valid GUID text, and
    ''' the page index goes along with it.
    ''' </summary>
    Private Sub panArchivio_eOpenHome(ByVal sGUID As String, iPagina As Integer)
        If sGUID = String.Empty Then
            Me.GoHome()
        Else
            Me.GoHomeMacchina(New Guid(sGUID), iPagina)
        End If
    End Sub

#End Region

#Region " Menu File "

    Private Sub mnuFileExit_Click(sender As System.Object, e As System.EventArgs) Handles mnuFileExit.Click

        App.BaseApp.Current.Exit()

    End Sub

    ''' <summary>
    ''' Bound to both the menu item and the buSaveAll toolbar button; children that are not frmDoc
    ''' are passed over without notice.
    ''' </summary>
    Private Sub mnuFileSaveAll_Click(sender As System.Object, e As System.EventArgs) Handles mnuFileSaveAll.Click, buSaveAll.Click

        ' Only frmDoc children marked as modified are saved. A failed UpdateItem shows the pending
        ' event. An exception is shown per form, and the remaining forms are still saved.
        For Each frmChild As System.Windows.Forms.Form In Me.MdiChildren
            If TypeOf frmChild Is frmDoc Then
                Try
                    'sono sicuro del cast
                    With CType(frmChild, frmDoc)
                        If .isModi Then
                            If Not (.UpdateItem) Then App.BaseApp.Current.EventMan.Display()
                        End If
                    End With
                Catch ex As Exception
                    App.BaseApp.Current.EventMan.Generate(ex)
                    App.BaseApp.Current.EventMan.Display()
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Authorization for key 145 resolves in this order: no library entry for the key grants access
    ''' outright; a user entry with Valore &amp;HFF grants it; a user entry with Valore 0 grants it
    ''' only to the user whose UserGUID equals GlobalGUID("Admin"); a missing user entry or any
    ''' other value leaves access denied and leads to the elevation prompt. For example, a non-admin
    ''' user whose entry holds 0 must obtain another user's authorization.
    ''' </summary>
    Private Sub mnuFileBackupDB_Click(sender As System.Object, e As System.EventArgs) Handles mnuFileBackupDB.Click

        ' Starts False because it is not initialized, so every branch that does not set it
        ' explicitly counts as denied.
        Dim boAutorizzato As Boolean

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(145)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(145)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            ' Asks for another user's authorization. Both Autorizzato and NecessitaPassword grant
            ' access. There is no Case Else, so any other result leaves boAutorizzato False and the
            ' command does nothing.
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(145, clAuth, clUtente.CurrentUser.ToString)
            ' clAuth cannot be Nothing here, because a missing library entry has already set
            ' boAutorizzato to True and skipped this block.
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            ' The first attempt passes an empty path. Only if it fails is a default name with
            ' prefix AUTO and extension BAK built and shown through event 142. The second backup
            ' to that file runs only when Display returns Yes.
            If BackupDB("") Then
                'tutto ok
            Else
                Dim sFile As String = BaseApp.GetDefaultFileName("AUTO", "BAK")
                App.BaseApp.Current.EventMan.Generate(142, {sFile})
                ' Display is compared with clEvent.MsgBoxResult.Yes, so any other answer skips the
                ' second attempt.
                If (App.BaseApp.Current.EventMan.Display = clEvent.MsgBoxResult.Yes) Then BackupDB(sFile)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Runs the same authorization sequence as the backup command, but with key 155; once cleared,
    ''' RestoreDB is called with no further confirmation in this handler.
    ''' </summary>
    Private Sub mnuFileRestoreDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileRestoreDB.Click
        Dim boAutorizzato As Boolean

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(155)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(155)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            ' As in the backup command, only NonAutorizzato or a result not listed below keeps
            ' access denied.
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(155, clAuth, clUtente.CurrentUser.ToString)
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            RestoreDB()
        End If

    End Sub

    ''' <summary>
    ''' Key 2655 guards the machine export; when the user is cleared, frmExportMacchina opens
    ''' modally with the main window as owner, and the handler waits until it closes.
    ''' </summary>
    Private Sub mnuFileExportMacchina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportMacchina.Click
        Dim boAutorizzato As Boolean

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(2655)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(2655)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(2655, clAuth, clUtente.CurrentUser.ToString)
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            Dim frm As New frmExportMacchina
            Call frm.ShowDialog(Me)
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as the machine export, with key 2665 guarding frmExportNorma.
    ''' </summary>
    Private Sub mnuFileExportNorma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportNorma.Click
        Dim boAutorizzato As Boolean

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(2665)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(2665)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(2665, clAuth, clUtente.CurrentUser.ToString)
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            Dim frm As New frmExportNorma
            Call frm.ShowDialog(Me)
        End If

    End Sub

    ''' <summary>
    ''' Key 12975 guards frmExportRaccolta; the collection import below checks the same key, so one
    ''' grant covers both commands.
    ''' </summary>
    Private Sub mnuFileExportCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportCollection.Click
        Dim boAutorizzato As Boolean

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(12975)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(12975)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(12975, clAuth, clUtente.CurrentUser.ToString)
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            Dim frm As New frmExportRaccolta
            Call frm.ShowDialog(Me)
        End If

    End Sub

    ''' <summary>
    ''' Key 2755 guards the machine import; after a confirmed import the shared WinMan tree is
    ''' reloaded.
    ''' </summary>
    Private Sub mnuFileImportMacchina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileImportMacchina.Click
        Dim boAutorizzato As Boolean

        ' Declared at method level and reused as the loop variable of the For Each that closes the
        ' children.
        Dim frmChild As System.Windows.Forms.Form

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(2755)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(2755)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(2755, clAuth, clUtente.CurrentUser.ToString)
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            ' Import runs only with no MDI children open. If event 2703 is not generated or not
            ' confirmed with Ok, the children stay open and the check below skips the import
            ' without further notice.
            If MdiChildren.Length > 0 Then
                'una macchina è aperta e può essere modificata,
                'scelgo se procedere alla importazione e permettere la chiusura automatica
                '  ATTENZIONE: ISTANZA ESISTENTE
                If App.BaseApp.Current.EventMan.Generate(2703) Then
                    'chiede conferma sulla chiusura
                    If App.BaseApp.Current.EventMan.Display = clEvent.MsgBoxResult.Ok Then
                        ' MdiChildren returns an array, so closing forms inside the loop does not
                        ' alter the sequence being enumerated.
                        For Each frmChild In MdiChildren
                            frmChild.Close()
                        Next
                    End If
                End If
            End If
            ' The count is read again instead of trusting the branch above, because a child can
            ' cancel its own closing; if any child is still open, the import is skipped.
            If MdiChildren.Length = 0 Then
                ' Created before the Try, so the Finally disposes it whether the dialog is
                ' confirmed, cancelled or throws.
                Dim oMan As New DataObjects.Library.DataObjectCommandImpExp("Import")
                'Apre oOB in un FORM con modalità import
                Try
                    ' Using disposes the import form before oMan is disposed in the Finally, so
                    ' the form does not outlive the command object it was given.
                    Using frm As New frmImportMacchina(oMan)
                        'ho già fatto la validazione della form,
                        'prelevo db da own database di import
                        'ma ricarico il db di macchina
                        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' Only DialogResult.OK reloads the tree; a cancelled dialog leaves the
                            ' displayed tree as it was.
                            WinMan.Current.ReloadTree()
                        End If
                    End Using
                Finally
                    oMan.Dispose()
                End Try
                ' Forces a collection of generations 0 and 1 after both the form and the command
                ' object are disposed; it runs whether or not the dialog was confirmed.
                System.GC.Collect(1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Key 2765 guards the norm import, which uses the same close-children-then-import sequence and
    ''' the same 2703 confirmation as the machine import.
    ''' </summary>
    Private Sub mnuFileImportNorma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileImportNorma.Click
        Dim boAutorizzato As Boolean

        Dim frmChild As System.Windows.Forms.Form

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(2765)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(2765)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(2765, clAuth, clUtente.CurrentUser.ToString)
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            If MdiChildren.Length > 0 Then
                'una norma è aperta e può essere modificata,
                'scelgo se procedere alla importazione e permettere la chiusura automatica
                '  ATTENZIONE: ISTANZA ESISTENTE
                If App.BaseApp.Current.EventMan.Generate(2703) Then
                    'chiede conferma sulla chiusura
                    If App.BaseApp.Current.EventMan.Display = clEvent.MsgBoxResult.Ok Then
                        For Each frmChild In MdiChildren
                            frmChild.Close()
                        Next
                    End If
                End If
            End If
            If MdiChildren.Length = 0 Then
                ' Unlike the machine import, the command receives the name "ImportNorma", Nothing
                ' as its second argument, and the string array Norma, Statistiche.
                Dim oMan As New DataObjects.Library.DataObjectCommandImpExp("ImportNorma", Nothing, {"Norma", "Statistiche"})
                'Apre oOB in un FORM con modalità import
                Try
                    Using frm As New frmImportNorma(oMan)
                        'ho già fatto la validazione della form,
                        'prelevo db da own database di import
                        'ma ricarico il db di macchina
                        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' A confirmed import reloads both the panNormativa and the
                            ' panCheckList trees instead of the WinMan tree.
                            Me.panNormativa.ReloadTree()
                            Me.panCheckList.ReloadTree()
                        End If
                    End Using
                Finally
                    oMan.Dispose()
                End Try
                System.GC.Collect(1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks key 12975, the same key as the collection export. The dialog result is not read
    ''' afterwards: no tree is reloaded and no collection is forced, unlike the other two imports.
    ''' </summary>
    Private Sub mnuFileImportCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileImportCollection.Click
        Dim boAutorizzato As Boolean

        Dim frmChild As System.Windows.Forms.Form

        Dim clAuth As clAutorizzazioneUtente = clUtente.LibreriaAutorizzazioni(12975)
        If clAuth IsNot Nothing Then
            Dim clUserAuth As clAutorizzazioneUtente = clUtente.CurrentUser.Autorizzazioni(12975)
            If Not clUserAuth Is Nothing Then
                If clUserAuth.Valore = &HFF Then
                    boAutorizzato = True
                Else
                    If clUserAuth.Valore = 0 AndAlso clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then
                        boAutorizzato = True
                    End If
                End If
            End If
        Else
            boAutorizzato = True
        End If
        If Not boAutorizzato Then
            Dim iAuth As enAutorizzazioneElevata = clUtente.CurrentUser.GetAuthorizationFromAnotherUser(12975, clAuth, clUtente.CurrentUser.ToString)
            Select Case iAuth
                Case enAutorizzazioneElevata.Autorizzato
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NecessitaPassword
                    boAutorizzato = True
                Case enAutorizzazioneElevata.NonAutorizzato
                    boAutorizzato = False
            End Select
        End If

        If boAutorizzato Then
            If MdiChildren.Length > 0 Then
                'una norma è aperta e può essere modificata,
                'scelgo se procedere alla importazione e permettere la chiusura automatica
                '  ATTENZIONE: ISTANZA ESISTENTE
                If App.BaseApp.Current.EventMan.Generate(2703) Then
                    'chiede conferma sulla chiusura
                    If App.BaseApp.Current.EventMan.Display = clEvent.MsgBoxResult.Ok Then
                        For Each frmChild In MdiChildren
                            frmChild.Close()
                        Next
                    End If
                End If
            End If
            If MdiChildren.Length = 0 Then
                ' Built with "ImportRaccolta" and the array norCartello, Statistiche, and disposed
                ' in the Finally as in the other imports.
                Dim oMan As New DataObjects.Library.DataObjectCommandImpExp("ImportRaccolta", Nothing, {"norCartello", "Statistiche"})
                'Apre oOB in un FORM con modalità import
                Try
                    Using frm As New frmImportRaccolta(oMan)
                        'ho già fatto la validazione della form,
                        'prelevo db da own database di import
                        'ma ricarico il db di macchina
                        Call frm.ShowDialog(Me)
                    End Using
                Finally
                    oMan.Dispose()
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calls ShowDataSet with Nothing and True, with no authorization check or open-children test,
    ''' unlike the import commands.
    ''' </summary>
    Private Sub mnuFileTestImport_Click(sender As System.Object, e As System.EventArgs) Handles mnuFileTestImport.Click

        Jallavik.Framework.App.BaseApp.ShowDataSet(Nothing, True)

    End Sub

    ''' <summary>
    ''' A new PrinterSettings starts from the default printer, and the page settings are built from
    ''' it, so the dialog opens with defaults rather than the previous choices. The dialog's result
    ''' is not read, and any exception is caught and ignored.
    ''' </summary>
    Private Sub mnuFilePrintSetup_Click(sender As System.Object, e As System.EventArgs) Handles mnuFilePrintSetup.Click
        Try
            Dim oSettings As New System.Drawing.Printing.PrinterSettings
            Dim oPage As New System.Drawing.Printing.PageSettings(oSettings)
            Me.diaSetup.PageSettings = oPage
            Me.diaSetup.PrinterSettings = oSettings
            Me.diaSetup.ShowDialog()
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Menu Visualizza "

#Region " Events "

    ''' <summary>
    ''' Runs just before the View menu opens, so each pane's check mark shows its current
    ''' visibility; a pane that is Nothing shows unchecked because AndAlso stops before reading
    ''' Visible.
    ''' </summary>
    Private Sub mnuView_DropDownOpening(sender As Object, e As System.EventArgs) Handles mnuView.DropDownOpening

        Me.mnuViewArchivio.Checked = Not (Me.panArchivio Is Nothing) AndAlso Me.panArchivio.Visible
        Me.mnuViewNormativa.Checked = Not (Me.panNormativa Is Nothing) AndAlso Me.panNormativa.Visible
        Me.mnuViewCheckList.Checked = Not (Me.panCheckList Is Nothing) AndAlso Me.panCheckList.Visible
        Me.mnuViewFileSharing.Checked = Not (Me.panFileSharing Is Nothing) AndAlso Me.panFileSharing.Visible

    End Sub
    ''' <summary>
    ''' The bar's visibility copies the item's Checked state at the moment of the click.
    ''' </summary>
    Private Sub mnuViewToolBar_Click(sender As System.Object, e As EventArgs) Handles mnuViewToolBar.Click

        Me.barMain.Visible = Me.mnuViewToolBar.Checked

    End Sub

    Private Sub mnuViewStatusBar_Click(sender As System.Object, e As EventArgs) Handles mnuViewStatusBar.Click

        Me.barStatus.Visible = Me.mnuViewStatusBar.Checked

    End Sub

    ''' <summary>
    ''' Checked is read as the wanted state: unchecked hides the pane, and checked shows it through
    ''' Activate only when it is hidden. A pane that is Nothing makes the click do nothing, and the
    ''' three handlers below repeat this logic for their own panes.
    ''' </summary>
    Private Sub mnuViewArchivio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewArchivio.Click

        If Not Me.mnuViewArchivio.Checked Then
            If Not Me.panArchivio Is Nothing Then
                Call Me.panArchivio.Hide()
            End If
        Else
            If Not Me.panArchivio Is Nothing Then
                If Not Me.panArchivio.Visible Then
                    Call Me.panArchivio.Activate()
                End If
            End If
        End If

    End Sub

    Private Sub mnuViewNormativa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewNormativa.Click

        If Not Me.mnuViewNormativa.Checked Then
            If Not Me.panNormativa Is Nothing Then
                Call Me.panNormativa.Hide()
            End If
        Else
            If Not Me.panNormativa Is Nothing Then
                If Not Me.panNormativa.Visible Then
                    Call Me.panNormativa.Activate()
                End If
            End If
        End If

    End Sub

    Private Sub mnuViewCheckList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewCheckList.Click

        If Not Me.mnuViewCheckList.Checked Then
            If Not Me.panCheckList Is Nothing Then
                Call Me.panCheckList.Hide()
            End If
        Else
            If Not Me.panCheckList Is Nothing Then
                If Not Me.panCheckList.Visible Then
                    Call Me.panCheckList.Activate()
                End If
            End If
        End If

    End Sub

    Private Sub mnuViewFileSharing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFileSharing.Click

        If Not Me.mnuViewFileSharing.Checked Then
            If Not Me.panFileSharing Is Nothing Then
                Call Me.panFileSharing.Hide()
            End If
        Else
            If Not Me.panFileSharing Is Nothing Then
                If Not Me.panFileSharing.Visible Then
                    Call Me.panFileSharing.Activate()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Bound to both the menu item and the buHome toolbar button.
    ''' </summary>
    Private Sub mnuViewHome_Click(sender As System.Object, e As EventArgs) Handles mnuViewHome.Click, buHome.Click

        Me.GoHome()

    End Sub

    ''' <summary>
    ''' Reloads the shared WinMan tree, which is the same call a confirmed machine import makes.
    ''' </summary>
    Private Sub mnuViewReload_Click(sender As Object, e As EventArgs) Handles mnuViewReload.Click
        WinMan.Current.ReloadTree()
    End Sub

#End Region

#Region " Sottomenu Temi "

#Region " Events "

    ''' <summary>
    ''' Syncs the theme submenu with the stored preference each time it opens. The preference is the
    ''' user's CEM447 key, falling back to ThemeMan.ThemeInSettings when that key is empty. Existing
    ''' items are checked, kept or hidden in one pass, and each of their names found in lstTemi is
    ''' removed from the list; the names left over become new items. Those new items carry their
    ''' name in Tag, so the next opening finds them in the first pass and they are not added twice.
    ''' </summary>
    Private Sub mnuViewTheme_DropDownOpening(sender As Object, e As EventArgs) Handles mnuViewTheme.DropDownOpening

        Dim sThemePref As String
        Dim sTheme As String


        'Lista Temi da Config.Temi.xml dei temi disponibili
        Dim lstTemi As List(Of String) = App.BaseApp.Current.ThemeMan.GetThemeList

        'Temi caricato dalle impostazioni REG dell'utente 
        sThemePref = clUtente.CurrentUser.Configurazione("CEM447.ThemeManager.Custom.Theme")
        'Temi di default caricato dalle impostazioni REG di Framework
        sTheme = App.BaseApp.Current.ThemeMan.ThemeInSettings
        ' If both sources are empty, sThemePref stays empty and only items with an empty Tag get
        ' checked.
        If String.IsNullOrEmpty(sThemePref) Then
            sThemePref = sTheme
        End If

        'Controlla se è visibile mnuViewThemeEditor solo se CEM446.ThemeManager.Editor.Abilita non è impostata o è SI
        Dim bInserisciSeparatore As Boolean = True
        For Each Item As ToolStripItem In Me.mnuViewTheme.DropDownItems
            If Item Is Me.mnuViewThemeEditor Then
                ' Any value other than exactly NO, including an empty one, shows the editor; the
                ' setting is read from SystemUser, not CurrentUser.
                Item.Visible = (clUtente.SystemUser.Configurazione("CEM446.ThemeManager.Editor.Abilita") <> "NO")
            ElseIf TypeOf Item Is ToolStripMenuItem Then
                With CType(Item, ToolStripMenuItem)

                    ' A Tag of Nothing is treated as empty text.
                    Dim sTag As String = If(.Tag Is Nothing, String.Empty, .Tag.ToString)
                    Dim boChecked As Boolean = False
                    If String.IsNullOrEmpty(sTag) Then
                        boChecked = String.IsNullOrEmpty(sThemePref)
                    Else
                        ' Removing the tag here is what keeps the loop below from creating a
                        ' duplicate item for it.
                        If lstTemi.Contains(sTag) Then
                            lstTemi.Remove(sTag)
                            boChecked = (sThemePref = sTag)
                        Else
                            ' Redmond2007 stays visible even when ThemeMan does not list it; any
                            ' other tagged item whose name is missing from the list is hidden and
                            ' left unchecked.
                            If sTag = "Redmond2007" Then
                                'lascialo
                                boChecked = (sThemePref = sTag)
                            Else
                                .Visible = False
                            End If
                        End If
                    End If
                    .Checked = boChecked
                End With
            End If
        Next

        ' Names listed before a "-" entry are each inserted at index 0, so they appear at the top
        ' in reverse order; names after it are appended at the bottom. For example, the list A, B,
        ' -, C puts B and then A above the existing items, and C at the end.
        bInserisciSeparatore = True
        For Each sName As String In lstTemi
            If sName = "-" Then
                bInserisciSeparatore = False
            Else
                Dim mnuTheme As New ToolStripMenuItem
                ' Spaces are removed only for the control Name, so "Dark Blue" gets the Name
                ' DarkBlue while Tag and Text keep the original text used for matching and
                ' display.
                mnuTheme.Name = sName.Replace(" ", String.Empty)
                mnuTheme.Tag = sName
                mnuTheme.Text = sName
                mnuTheme.Checked = (sThemePref = sName)
                ' Each created item uses the default-theme click handler, which takes the theme
                ' name from Tag.
                AddHandler mnuTheme.Click, AddressOf Me.mnuViewThemeDefault_Click
                If bInserisciSeparatore Then
                    Me.mnuViewTheme.DropDownItems.Insert(0, mnuTheme)
                Else
                    Me.mnuViewTheme.DropDownItems.Add(mnuTheme)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Handles the designed default item and the items created above. ThemeInSettings is cleared
    ''' first, so afterwards the dropdown falls back only to the user's stored key. A non-empty Tag
    ''' is loaded through LoadTheme and saved as the preference only if loading succeeds; otherwise
    ''' the preference is cleared. An empty or missing Tag applies DefaultTheme and clears the
    ''' preference, so the next opening finds both sources empty and checks only untagged items.
    ''' </summary>
    Private Sub mnuViewThemeDefault_Click(sender As Object, e As EventArgs) Handles mnuViewThemeDefault.Click

        ' A sender that is not a ToolStripMenuItem makes the handler do nothing, and
        ' ThemeInSettings is then left unchanged.
        If TypeOf sender Is ToolStripMenuItem Then
            App.BaseApp.Current.ThemeMan.ThemeInSettings = String.Empty
            Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            If mnu IsNot Nothing AndAlso mnu.Tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(mnu.Tag.ToString) Then
                If App.BaseApp.Current.ThemeMan.LoadTheme(mnu.Tag.ToString) Then
                    'ok loaded and activated
                    clUtente.CurrentUser.Configurazione("CEM447.ThemeManager.Custom.Theme") = mnu.Tag.ToString
                Else
                    'theme not found
                    clUtente.CurrentUser.Configurazione("CEM447.ThemeManager.Custom.Theme") = String.Empty
                End If
            Else
                App.BaseApp.Current.ThemeMan.DefaultTheme()
                'evita il caricamento del default theme come preferenza (e'in settings del framework!)
                clUtente.CurrentUser.Configurazione("CEM447.ThemeManager.Custom.Theme") = String.Empty
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each click creates and shows a new modeless editor window, so several can be open at once.
    ''' </summary>
    Private Sub mnuViewThemeEditor_Click(sender As Object, e As EventArgs) Handles mnuViewThemeEditor.Click

        Dim frm As New Jallavik.Framework.UI.EasyRender.frmEasyRenderEditor
        frm.Show()

    End Sub


#End Region


#End Region

#End Region

#Region " Menu Locale "

    ''' <summary>
    ''' Bound to both the Locale menu and its copy in the View menu. It sets Localisation to "it",
    ''' then raises event 110 with the language name in Italian and English and displays it at once.
    ''' </summary>
    Private Sub mnuLocaleITA_Click(sender As Object, e As System.EventArgs) Handles mnuLocaleITA.Click, mnuViewLocaleITA.Click
        App.BaseApp.Localisation = "it"
        App.BaseApp.Current.EventMan.Generate(110, New String() {"Italiano", "Italian"})
        App.BaseApp.Current.EventMan.Display()
    End Sub

    ''' <summary>
    ''' Follows the same sequence for "en", passing the English language name in both languages.
    ''' </summary>
    Private Sub mnuLocaleENG_Click(sender As Object, e As System.EventArgs) Handles mnuLocaleENG.Click, mnuViewLocaleENG.Click
        App.BaseApp.Localisation = "en"
        App.BaseApp.Current.EventMan.Generate(110, New String() {"Inglese", "English"})
        App.BaseApp.Current.EventMan.Display()
    End Sub

#End Region

#Region " Menu Tool "

    ''' <summary>
    ''' Opens the management window for "Norma" with the condition Tipo &lt;&gt; 'CKL', so rows of
    ''' that type are left out; the parameters carry the window titles, the NormaTipo image list
    ''' name and its format string.
    ''' </summary>
    Private Sub mnuToolManNorme_Click(sender As System.Object, e As System.EventArgs) Handles mnuToolManNorme.Click

        Dim ea As New OpenManFormEventArgs("Norma", String.Empty, " Tipo <> 'CKL' ")
        ea.Parameters.Add("TitleWin", App.BaseApp.GetString("Gestione norme"))
        ea.Parameters.Add("TitleBig", App.BaseApp.GetString("Tutte le norme"))
        ea.Parameters.Add("IMAGELIST.NAME", "NormaTipo")
        ea.Parameters.Add("IMAGELIST.FORMAT", "16;24;32;48;")
        WinMan.Current.OpenMAN(ea)
        ' Also shows the Normativa pane when it exists and is hidden, so the pane and the
        ' management window are visible together.
        If Not (Me.panNormativa Is Nothing) AndAlso Not Me.panNormativa.Visible Then
            Me.panNormativa.Activate()
        End If

    End Sub

#End Region

End Class
