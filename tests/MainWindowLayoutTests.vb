Imports System.IO
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' The main window's View, Window, File, Edit and Tools menus: panels and bars, the layout of the last
''' session, the forms opened through WinMan, saving, the tool dialogs and the user settings.
''' </summary>
Public Class MainWindowLayoutTests

    ''' <summary>
    ''' The cast assumes the name is a menu item; any other kind of item makes CType throw
    ''' InvalidCastException instead of returning Nothing.
    ''' </summary>
    Private Shared Function Voce(ByVal f As mdiMain, ByVal sNome As String) As ToolStripMenuItem
        Return CType(MainWindow.Item(f, sNome), ToolStripMenuItem)
    End Function

    ' The modal form the click opens, answered with Cancel.
    Private Shared Function Modale(ByVal f As mdiMain, ByVal sNome As String) As Form
        ' frmAperto is set only inside the handler, so if no form comes up during the click,
        ' Nothing is returned; the callers' CType to frmPro then also gives Nothing, and their
        ' first property read throws NullReferenceException.
        Dim frmAperto As Form = Nothing
        ' The handler comes first and the click that shows the form comes second; setting
        ' DialogResult on a form shown with ShowDialog is what closes it in WinForms, so the click
        ' returns once the form has been recorded.
        MainWindow.Answering(Sub(frm)
                                 frmAperto = frm
                                 frm.DialogResult = DialogResult.Cancel
                             End Sub, Sub() MainWindow.Click(f, sNome))
        Return frmAperto
    End Function

    ''' <summary>
    ''' The main window opens with Home and its panels docked left; View shows and hides each panel and the bars.
    ''' </summary>
    <Fact>
    Public Sub ViewTogglesPanelsAndBars()
        Using f As mdiMain = MainWindow.Open()
            Assert.Contains(f.MdiChildren, Function(c) TypeOf c Is frmHome)
            ' The View drop-down is shown and hidden once before the check is read, so anything
            ' the menu sets when it opens is in place when mnuViewArchivio.Checked is asserted.
            Voce(f, "mnuView").ShowDropDown()
            Voce(f, "mnuView").HideDropDown()
            Assert.True(Voce(f, "mnuViewArchivio").Checked)
            For Each sPan As String In {"Archivio", "Normativa", "CheckList", "FileSharing"}
                Dim pan As DockContent = CType(MainWindow.Item(f, "pan" & sPan), DockContent)
                ' The check is first forced to match the panel, so each click starts from a known
                ' pair. For example, a visible panel gives Checked True, the click hides it, and
                ' then Checked must be False while IsHidden is True.
                Voce(f, "mnuView" & sPan).Checked = pan.Visible
                MainWindow.Click(f, "mnuView" & sPan)
                Assert.NotEqual(Voce(f, "mnuView" & sPan).Checked, pan.IsHidden)
                ' A click that hid the panel is undone by a second click, so every panel ends
                ' visible and docked left, whatever state it started in.
                If pan.IsHidden Then MainWindow.Click(f, "mnuView" & sPan)
                Assert.True(pan.Visible AndAlso pan.DockState = DockState.DockLeft, sPan)
            Next
            ' Each bar is toggled once and then expected hidden, so both bars must start visible;
            ' they are not shown again because the window is closed.
            MainWindow.Click(f, "mnuViewToolBar")
            MainWindow.Click(f, "mnuViewStatusBar")
            Assert.False(CType(MainWindow.Item(f, "barMain"), ToolStrip).Visible)
            Assert.False(CType(MainWindow.Item(f, "barStatus"), StatusStrip).Visible)
            ' Close is called before Using disposes the window so that the closing work runs; the
            ' last-session tests rely on it to write DockPanel.config.
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub WindowCloseAllClosesTheDocuments()
        Using f As mdiMain = MainWindow.Open()
            ' Home and one document are open at this point; Close all must remove both, Home
            ' included.
            MainWindow.Click(f, "mnuToolManPericoli")
            MainWindow.Click(f, "mnuWindowCloseAll")
            Assert.Empty(f.MdiChildren)
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Window > Last session brings back the layout written when the main window closed: a panel made a tabbed
    ''' document from its dock menu, the documents, the other panels docked left, the hidden one hidden.
    ''' </summary>
    <Fact>
    Public Sub LastSessionBringsBackTheLayoutSavedOnClose()
        ' Deleting the file first means the only saved layout Last session can find is the one
        ' this test writes on close.
        File.Delete(Path.Combine(Application.StartupPath, "DockPanel.config"))
        Using f As mdiMain = MainWindow.Open()
            MainWindow.Click(f, "mnuToolManCartelli")
            Dim panArchivio As DockContent = CType(MainWindow.Item(f, "panArchivio"), DockContent)
            ' The click goes to the panel's own dock menu, not to the main window, and the new
            ' dock state is awaited through HomeTests.Attendi instead of being read once right
            ' after the click.
            MainWindow.Click(panArchivio, "mnuTabbedDocument")
            HomeTests.Attendi(Function() panArchivio.DockState = DockState.Document)
            f.Close()
        End Using
        ' The file must exist after Close, because closing the main window is what writes it.
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "DockPanel.config")))
        Using f As mdiMain = MainWindow.Open()
            Dim panArchivio As DockContent = CType(MainWindow.Item(f, "panArchivio"), DockContent)
            ' On a fresh start the panel is docked left again: the saved layout is applied only by
            ' Window > Last session, not when the window opens.
            Assert.Equal(DockState.DockLeft, panArchivio.DockState)
            ' Closing every document first means the documents present afterwards can only come
            ' from the saved layout, not from the Home page opened at start.
            MainWindow.Click(f, "mnuWindowCloseAll")
            MainWindow.Click(f, "mnuWindowLastSession")
            HomeTests.Attendi(Function() panArchivio.DockState = DockState.Document)
            Assert.Contains(panArchivio, f.MdiChildren)
            ' The signage document opened in the first session must come back with the same
            ' Oggetto.
            Assert.Contains(f.MdiChildren, Function(c) TypeOf c Is frmDoc AndAlso CType(c, frmDoc).Oggetto = "norCartello")
            Assert.Contains(f.MdiChildren, Function(c) TypeOf c Is frmHome)
            For Each sPan As String In {"panNormativa", "panCheckList"}
                Dim pan As DockContent = CType(MainWindow.Item(f, sPan), DockContent)
                ' A parent TabPage that itself has a parent shows that the panel sits in an
                ' attached tab strip, not merely that its dock state is set.
                Assert.True(pan.DockState = DockState.DockLeft AndAlso TypeOf pan.Parent Is TabPage AndAlso pan.Parent.Parent IsNot Nothing, sPan)
            Next
            Assert.False(CType(MainWindow.Item(f, "panFileSharing"), DockContent).Visible)
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' With the panels docked as at the start, Window > Last session gives each its tab again, in the saved order and
    ''' all in view (the hidden file-sharing panel scrolled them).
    ''' </summary>
    <Fact>
    Public Sub LastSessionBringsBackEveryDockedPanelInItsPlace()
        ' Opening and closing with no changes saves the layout exactly as it is at the start.
        File.Delete(Path.Combine(Application.StartupPath, "DockPanel.config"))
        Using f As mdiMain = MainWindow.Open()
            f.Close()
        End Using
        Using f As mdiMain = MainWindow.Open()
            MainWindow.Click(f, "mnuWindowLastSession")
            ' The panel's parent is its TabPage, and the page's parent is the TabControl that
            ' holds all the left-docked tabs.
            Dim schede As TabControl = CType(CType(MainWindow.Item(f, "panArchivio"), Control).Parent.Parent, TabControl)
            ' xUnit compares the two sequences element by element, including their length. Page 0
            ' must hold panArchivio, page 1 panNormativa and page 2 panCheckList; a fourth page,
            ' such as file sharing, would make the counts differ.
            Assert.Equal({"panArchivio", "panNormativa", "panCheckList"}.Select(Function(s) CType(MainWindow.Item(f, s), Control)), schede.TabPages.Cast(Of TabPage).Select(Function(p) p.Controls(0)))
            ' A negative Left would mean the first tab had been scrolled out of view.
            Assert.True(schede.GetTabRect(0).Left >= 0)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub NewOpensThePropertiesOfANewObject()
        Using f As mdiMain = MainWindow.Open()
            ' Each item opens frmPro with Oggetto equal to its name's suffix; for example,
            ' mnuNewMacchina gives "Macchina".
            For Each sOggetto As String In {"Macchina", "Progetto", "Azienda", "Norma"}
                Dim frm As frmPro = CType(Modale(f, "mnuNew" & sOggetto), frmPro)
                Assert.Equal(sOggetto, frm.Oggetto)
            Next
            ' A check list has no form of its own: it is a Norma row whose Tipo is already set to
            ' "CKL", the same value the check-list manager filters on below.
            Dim frmCkl As frmPro = CType(Modale(f, "mnuNewCheckList"), frmPro)
            Assert.Equal("Norma", frmCkl.Oggetto)
            Assert.Equal("CKL", frmCkl.Riga("Tipo"))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ManageAndToolsOpenTheirForms()
        Using f As mdiMain = MainWindow.Open()
            ' Each array holds the item to click, the expected ObjectListed and the expected
            ' Filter. Filters are compared as literal strings, spaces included, and an empty
            ' string also stands for a Filter of Nothing because of the If on the assertion line.
            For Each sMan As String() In {({"buManage", "Azienda", ""}), ({"mnuFileManage", "Azienda", ""}),
                                          ({"mnuToolManNorme", "Norma", " Tipo <> 'CKL' "}),
                                          ({"mnuToolManCheckList", "Norma", " Tipo = 'CKL' "}), ({"mnuToolManUtenti", "Utente", ""})}
                MainWindow.Click(f, sMan(0))
                ' The form is read from ActiveMdiChild, so each click must leave its form active;
                ' if some other kind of child is active, the CType throws.
                Dim frm As frmMan = CType(f.ActiveMdiChild, frmMan)
                Assert.Equal(sMan(1), frm.Args.ObjectListed)
                Assert.Equal(sMan(2), If(frm.Args.Filter, ""))
            Next
            ' These items open frmDoc instead of frmMan, and each frmDoc's Oggetto is the table
            ' name paired with its item.
            For Each sDoc As String() In {({"mnuToolManPericoli", "norPericolo"}), ({"mnuToolManCartelli", "norCartello"}), ({"mnuToolManSezioni", "FascicoloTecnico"})}
                MainWindow.Click(f, sDoc(0))
                Assert.Equal(sDoc(1), CType(f.ActiveMdiChild, frmDoc).Oggetto)
            Next
            Dim frmSoc As frmPro = CType(Modale(f, "mnuToolProSocieta"), frmPro)
            Assert.Equal("Societa", frmSoc.Oggetto)
            ' The company properties are those of the row whose GUID is the application's global
            ' GUID for "Societa", not a new row.
            Assert.Equal(BaseApp.Current.GlobalGUID("Societa"), frmSoc.Riga("GUID"))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SaveAllSavesTheModifiedDocuments()
        Using f As mdiMain = MainWindow.Open()
            MainWindow.Click(f, "mnuToolManPericoli")
            Dim doc As frmDoc = CType(f.ActiveMdiChild, frmDoc)
            ' A new row with CI "SAVEALL" is enough to mark the document as modified.
            Dim dr As DataRow = doc.Righe.NewRow()
            dr("CI") = "SAVEALL"
            doc.Righe.Rows.Add(dr)
            Assert.True(doc.isModi)
            MainWindow.Click(f, "mnuFileSaveAll")
            Assert.False(doc.isModi)
            ' The count is read from the database, which proves that Save all wrote the row and
            ' did not only clear the flag; the row is then deleted so that later runs start
            ' without it.
            Assert.Equal(1, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM norPericolo WHERE CI = 'SAVEALL'")))
            MainWindow.Sql("DELETE FROM norPericolo WHERE CI = 'SAVEALL'")
            ' a document whose update throws is told (the unexpected error), not passed over as saved
            Dim rifiuta As DataRowChangeEventHandler = Sub() Throw New DataException("SAVEALL non salvato")
            ' A blank row makes the document modified again, so Save all has something to save.
            doc.Righe.Rows.Add(doc.Righe.NewRow())
            AddHandler doc.Righe.RowDeleting, rifiuta
            MainWindow.Click(f, "mnuFileSaveAll")
            ' The handler is removed as soon as the click returns, so that later work on Righe,
            ' the closing included, does not throw as well.
            RemoveHandler doc.Righe.RowDeleting, rifiuta
            ' The failure must come out as an event with ID 1 whose text carries the exception's
            ' message.
            Assert.Equal(1, BaseApp.Current.EventMan.LastID)
            Assert.Contains("SAVEALL non salvato", BaseApp.Current.EventMan.LastText)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub EditMenuActsOnTheFocusedControl()
        Using f As mdiMain = MainWindow.Open()
            ' txtSearch is a ToolStripTextBox, so focus is given to the TextBox inside it.
            Dim txt As TextBox = CType(MainWindow.Item(f, "txtSearch"), ToolStripTextBox).TextBox
            txt.Text = "pressa"
            txt.Focus()
            ' DoEvents lets the focus change settle before the menu is opened.
            Application.DoEvents()
            ' Under Mono the menu bar takes the focus when one of its menus opens
            Voce(f, "mnuEdit").ShowDropDown()
            ' The menu bar takes focus here, so Select all followed by Delete must still act on
            ' the text box focused before; deleting the full selection leaves the text empty.
            CType(MainWindow.Item(f, "barMenu"), MenuStrip).Focus()
            MainWindow.Click(f, "mnuSelectAll")
            MainWindow.Click(f, "mnuDel")
            Assert.Equal("", txt.Text)
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' File > Print setup shows the page setup (Mono, with no printer installed, says so in its place) on the
    ''' default printer's settings and a page of that printer, made afresh at each opening.
    ''' </summary>
    <Fact>
    Public Sub PrintSetupStartsFromTheDefaultPrinterEachTime()
        Using f As mdiMain = MainWindow.Open()
            Dim dia As PageSetupDialog = CType(MainWindow.Item(f, "diaSetup"), PageSetupDialog)
            ' The handler adds a settings object only when the page settings point to that same
            ' PrinterSettings, so a count of 2 means both openings showed a page made for the
            ' dialog's printer.
            Dim lis As New List(Of Drawing.Printing.PrinterSettings)
            For i As Integer = 1 To 2
                MainWindow.Answering(Sub(frm)
                                         If dia.PageSettings.PrinterSettings Is dia.PrinterSettings Then lis.Add(dia.PrinterSettings)
                                         frm.DialogResult = DialogResult.Cancel
                                     End Sub, Sub() MainWindow.Click(f, "mnuFilePrintSetup"))
            Next
            Assert.Equal(2, lis.Count)
            ' NotSame shows that each opening built a new PrinterSettings object instead of
            ' reusing the first.
            Assert.NotSame(lis(0), lis(1))
            Assert.True(lis(0).IsDefaultPrinter AndAlso lis(1).IsDefaultPrinter)
            f.Close()
        End Using
    End Sub

    ' Tools > Text models: azione on the models' table, then OK.
    Private Shared Sub Modelli(ByVal f As mdiMain, ByVal azione As Action(Of DataTable))
        MainWindow.Answering(Sub(frm)
                                 ' The Tag marks a form that has already been handled, so the
                                 ' table action and the OK click run only once for a form even if
                                 ' the handler is called again for it.
                                 If frm.Tag IsNot Nothing Then Return
                                 frm.Tag = True
                                 ' tabModelli resolves to a DataTable rather than a control; the
                                 ' action edits the data behind the grid directly.
                                 azione(CType(MainWindow.Item(frm, "tabModelli"), DataTable))
                                 CType(MainWindow.Item(frm, "buOk"), Button).PerformClick()
                             End Sub, Sub() MainWindow.Click(f, "mnuToolManModelli"))
    End Sub

    <Fact>
    Public Sub TextModelsAreAddedEditedAndDeletedInModelli()
        Const sTesto As String = "SELECT Testo FROM Modelli WHERE Nome = 'PROVA'"
        Using f As mdiMain = MainWindow.Open()
            ' the grid under Mono leaves an empty new row where it was clicked: it is no model
            Modelli(f, Sub(t)
                           ' Values go in column order: GUID, Nome, Testo. The second row has only
                           ' a GUID and leaves Nome null, like the empty row the grid leaves
                           ' behind; the next query expects no such row in the table.
                           t.Rows.Add(Guid.NewGuid, "PROVA", "uno")
                           t.Rows.Add(Guid.NewGuid)
                       End Sub)
            Assert.Equal("uno", MainWindow.Scalar(sTesto))
            Assert.Equal(0, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Modelli WHERE Nome IS NULL")))
            Modelli(f, Sub(t) t.Select("Nome = 'PROVA'")(0)("Testo") = "due")
            Assert.Equal("due", MainWindow.Scalar(sTesto))
            Modelli(f, Sub(t) t.Select("Nome = 'PROVA'")(0).Delete())
            ' After the delete the query finds no row, so Scalar returns Nothing.
            Assert.Null(MainWindow.Scalar(sTesto))
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Two models typed one after the other in the grid's new row (cell, edit, text), as the user types them, are both saved.
    ''' </summary>
    <Fact>
    Public Sub TwoTextModelsTypedInTheGridAreBothSaved()
        Using f As mdiMain = MainWindow.Open()
            Modelli(f, Sub(t)
                           ' The action receives the table, not the form, so the form is looked up
                           ' among the open forms; Single throws if no such form or more than one
                           ' is open.
                           Dim frm As frmToolModelli = Application.OpenForms.OfType(Of frmToolModelli)().Single
                           For Each s() As String In {New String() {"Saluto", "Cordiali saluti"}, New String() {"Oggetto", "Verifica annuale"}}
                               For i As Integer = 0 To 1
                                   Dim grd As DataGridView = CType(MainWindow.Item(frm, "grdModelli"), DataGridView)
                                   ' For i = 0 the Nome cell of NewRowIndex is made current, which
                                   ' starts a new row; for i = 1 the Testo cell is taken from
                                   ' CurrentCellAddress.Y, the row just started. The second model
                                   ' therefore starts on the new row again.
                                   grd.CurrentCell = grd({"Nome", "Testo"}(i), If(i = 0, grd.NewRowIndex, grd.CurrentCellAddress.Y))
                                   grd.BeginEdit(True)
                                   grd.EditingControl.Text = s(i)
                                   ' DoEvents lets the grid handle the text change before the
                                   ' current cell moves, which is what commits each typed value.
                                   Application.DoEvents()
                               Next
                           Next
                       End Sub)
            Assert.Equal("Cordiali saluti", MainWindow.Scalar("SELECT Testo FROM Modelli WHERE Nome = 'Saluto'"))
            Assert.Equal("Verifica annuale", MainWindow.Scalar("SELECT Testo FROM Modelli WHERE Nome = 'Oggetto'"))
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A saved model's text edited and Return pressed, then the next saved model, holding the current cell, taken
    ''' away by its row header and the grid's Delete key: OK saves the edit and the deletion.
    ''' </summary>
    <Fact>
    Public Sub TextModelEditedAndAnotherDeletedWithTheDeleteKeyAreSaved()
        Dim g() As Guid = {Guid.NewGuid, Guid.NewGuid}
        Using f As mdiMain = MainWindow.Open()
            For i As Integer = 0 To 1
                ' Two saved rows, named "00 0" and "00 1", both start with Testo 'prima'; the
                ' assertions expect the row reached after Return on "00 0" to be "00 1".
                MainWindow.Sql("INSERT INTO Modelli (GUID, Nome, Testo) VALUES (@p0, @p1, 'prima')", g(i), "00 " & i)
            Next
            Modelli(f, Sub(t)
                           Dim frm As frmToolModelli = Application.OpenForms.OfType(Of frmToolModelli)().Single
                           Dim grd As DataGridView = CType(MainWindow.Item(frm, "grdModelli"), DataGridView)
                           grd.CurrentCell = grd("Testo", t.Rows.IndexOf(t.Select("Nome = '00 0'")(0)))
                           grd.BeginEdit(True)
                           grd.EditingControl.Text = "dopo"
                           ' The key is passed through MainWindow.Invoke to the grid's
                           ' ProcessDataGridViewKey, as a key the grid handles itself; Enter
                           ' commits the edit and moves the current cell down one row.
                           MainWindow.Invoke(grd, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Enter))
                           ' Column -1 is the row header, so the click selects the whole current
                           ' row, which the Delete key then removes.
                           MainWindow.ClickCell(grd, -1, grd.CurrentRow.Index)
                           MainWindow.Invoke(grd, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Delete))
                       End Sub)
            Assert.Equal("dopo", MainWindow.Scalar("SELECT Testo FROM Modelli WHERE GUID = @p0", g(0)))
            Assert.Equal(0, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Modelli WHERE GUID = @p0", g(1))))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UserSettingsAreSavedOnCloseAndReadBack()
        Const sDato As String = "CEM447.ThemeManager.Custom.Theme"
        Using f As mdiMain = MainWindow.Open()
            ' The value is only set in memory here; it is the Close on the next line that has to
            ' write it.
            clUtente.CurrentUser.Configurazione(sDato) = "Prova"
            f.Close()
        End Using
        ' Reading from UtenteConfigurazione proves that the value was saved when the window
        ' closed.
        Assert.Equal("Prova", MainWindow.Scalar("SELECT Valore FROM UtenteConfigurazione WHERE Dato = @p0", sDato))
        Dim dt As New DataTable
        Using da As New SqlClient.SqlDataAdapter("SELECT * FROM Utente WHERE CI = 'admin'", BaseApp.Current.ConnectionMan.MyConnection("Tests"))
            da.Fill(dt)
        End Using
        ' A new clUtente is built from the admin row just read, so the value comes back from
        ' stored data and not from CurrentUser's memory.
        Assert.Equal("Prova", New clUtente(dt.Rows(0)).Configurazione(sDato))
        clUtente.CurrentUser.Configurazione(sDato) = ""
        MainWindow.Sql("DELETE FROM UtenteConfigurazione WHERE Dato = @p0", sDato)
    End Sub

    <Fact>
    Public Sub FileSharingProfileIsSavedInTheSettings()
        Using f As mdiMain = MainWindow.Open()
            Dim sLette As New List(Of String)
            ' There are two passes. The first reads the current folder into sLette(0) and writes
            ' the temp path. The second, with Nothing, reads the temp path into sLette(1) and
            ' writes sLette(0) back.
            For Each sNuova As String In {Path.GetTempPath, Nothing}
                MainWindow.Answering(Sub(frm)
                                         If frm.Tag IsNot Nothing Then Return
                                         frm.Tag = True
                                         Dim txt As TextBox = CType(MainWindow.Item(frm, "txtCartella"), TextBox)
                                         sLette.Add(txt.Text)
                                         txt.Text = If(sNuova, sLette(0))
                                         CType(MainWindow.Item(frm, "buOk"), Button).PerformClick()
                                     End Sub, Sub() MainWindow.Click(f, "mnuToolManFileSharing"))
            Next
            ' The second opening reads back the folder the first one saved (then the old one is put back).
            Assert.Equal(Path.GetTempPath, sLette(1))
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The active document's barMain items (a home page's, a list's) are in the main bar, and leave it when
    ''' another document is active (opened, or brought forward from the Finestra menu) or none is.
    ''' </summary>
    <Fact>
    Public Sub ActiveChildToolbarIsMergedIntoTheMainBar()
        ' The seeding runs first because the test opens the machine home page for PanelTests.gMac.
        PanelTests.Seed()
        Using f As mdiMain = MainWindow.Open()
            Dim bar As ToolStrip = CType(MainWindow.Item(f, "barMain"), ToolStrip)
            Dim home As frmHome = f.MdiChildren.OfType(Of frmHome).Single
            Dim tbr As ToolStripItem = CType(MainWindow.Item(home, "tbrPrint"), ToolStripItem)
            ' The item object itself, not a copy, is searched for among barMain's items.
            Assert.Contains(tbr, bar.Items.Cast(Of ToolStripItem))
            f.GoHomeMacchina(PanelTests.gMac)
            Application.DoEvents()
            ' Opening the machine home page makes it the active child, so Home's items have to
            ' leave the main bar.
            Assert.DoesNotContain(tbr, bar.Items.Cast(Of ToolStripItem))
            MainWindow.Click(f, "mnuFileManage")
            Dim man As frmMan = f.MdiChildren.OfType(Of frmMan).Single
            Assert.Contains(CType(MainWindow.Item(man, "tbrNew"), ToolStripItem), bar.Items.Cast(Of ToolStripItem))
            MainWindow.Click(f, "mnuToolManPericoli")
            Dim doc As frmDoc = f.MdiChildren.OfType(Of frmDoc).Single
            Assert.Contains(CType(MainWindow.Item(doc, "tbrSave"), ToolStripItem), bar.Items.Cast(Of ToolStripItem))
            doc.Close()
            ' MDI window-list entries carry a number before the form's title, so the entry is
            ' matched on the end of its text; Last picks the final such entry.
            CType(MainWindow.Item(f, "mnuWindow"), ToolStripMenuItem).DropDownItems.OfType(Of ToolStripMenuItem).Last(Function(v) v.Text.EndsWith(home.Text)).PerformClick()
            Application.DoEvents()
            Assert.Contains(tbr, bar.Items.Cast(Of ToolStripItem))
            man.Close()
            f.MdiChildren.OfType(Of frmHomeMacchina).Single.Close()
            home.Close()
            ' With Home closed and no child active, none of its items remain in the bar.
            Assert.DoesNotContain(tbr, bar.Items.Cast(Of ToolStripItem))
            f.Close()
        End Using
    End Sub

End Class
