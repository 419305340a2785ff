Imports System.Data.SqlClient
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager
Imports Aga.Controls.Tree
Imports Jallavik.Macchine.Core.UI.Tree

''' <summary>
''' The window manager's PRO, MAN and DOC forms, opened from the main window and its panels as the program
''' opens them, against the SQL Server stand-in.
''' </summary>
Public Class WinManTests

    ''' <summary>
    ''' A company with its Statistiche row, as the program saves them.
    ''' </summary>
    Private Shared Function NuovaAzienda() As Guid
        Dim g As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO Azienda (GUID, RagioneSociale) VALUES (@p0, @p1)", g, "Az " & g.ToString)
        MainWindow.Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Azienda')", g)
        Return g
    End Function

    Private Shared Function NuovoProgetto(ByVal gAzienda As Guid, ByVal sCI As String) As Guid
        Dim g As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO Progetto (GUID, GUIDP_Azienda, CI, flLinea) VALUES (@p0, @p1, @p2, 0)", g, gAzienda, sCI)
        MainWindow.Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Progetto')", g)
        Return g
    End Function

    ''' <summary>
    ''' New machine from the archive panel (frmArchivio.Nuovo("Macchina") with the project as GUIDP, as on a
    ''' selected project): Cancel saves nothing, OK saves the row under the project with its Statistiche row.
    ''' </summary>
    <Fact>
    Public Sub ProFormSavesANewMacchinaWithItsStatisticheRowAndCancelSavesNothing()
        Using f As mdiMain = MainWindow.Open()
            Try
                Dim panArchivio As frmArchivio = CType(MainWindow.Item(f, "panArchivio"), frmArchivio)
                Dim gProgetto As Guid = NuovoProgetto(NuovaAzienda(), "PRJ")
                Dim dicPara As New Dictionary(Of String, Object) From {{"GUIDP", gProgetto}}
                Dim sCI As String = "MAC " & Guid.NewGuid.ToString
                Dim iStatistiche As Integer = CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Statistiche"))

                Compila("CI", Sub(c) c.Text = sCI, False)
                panArchivio.Nuovo("Macchina", dicPara)
                Assert.Equal(0, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Macchina WHERE GUIDP_Progetto = @p0", gProgetto)))
                Assert.Equal(iStatistiche, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Statistiche")))

                Compila("CI", Sub(c) c.Text = sCI, True)
                panArchivio.Nuovo("Macchina", dicPara)
                Dim gMacchina As Guid = CType(MainWindow.Scalar("SELECT GUID FROM Macchina WHERE GUIDP_Progetto = @p0 AND CI = @p1", gProgetto, sCI), Guid)
                Assert.Equal("Macchina", MainWindow.Scalar("SELECT Tabella FROM Statistiche WHERE GUID = @p0", gMacchina))
                Assert.Equal("admin", MainWindow.Scalar("SELECT UtenteCreazioneCI FROM Statistiche WHERE GUID = @p0", gMacchina))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A company selected in the archive with its events on (WinMan.EnsureVisibleInTree("Azienda", ..., True))
    ''' opens the manager of its projects: only that company's, in code order.
    ''' </summary>
    <Fact>
    Public Sub ManFormListsTheCompanysProjectsFilteredAndOrdered()
        Using f As mdiMain = MainWindow.Open()
            Try
                Dim gAzienda As Guid = NuovaAzienda()
                NuovoProgetto(gAzienda, "B")
                NuovoProgetto(gAzienda, "A")
                NuovoProgetto(NuovaAzienda(), "C")

                WinMan.Current.EnsureVisibleInTree("Azienda", gAzienda, True, False)
                Dim frm As frmMan = f.MdiChildren.OfType(Of frmMan)().Single
                Assert.Equal("Progetto", frm.Args.ObjectListed)
                Assert.Equal(New String() {"A", "B"}, (From r As DataRowView In frm.Righe Select CStr(r("CI"))).ToArray)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A click on the column's cell of the document grid's new row, as the user clicks it; renders the grid then
    ''' shown (a fresh one once the click has added the row).
    ''' </summary>
    Private Shared Function ClickNewRow(ByVal frm As frmDoc, ByVal sColonna As String) As DataGridView
        Dim grd As DataGridView = CType(MainWindow.Item(frm, "grdRighe"), DataGridView)
        MainWindow.ClickCell(grd, grd.Columns(sColonna).Index, grd.NewRowIndex)
        Application.DoEvents()
        Return CType(MainWindow.Item(frm, "grdRighe"), DataGridView)
    End Function

    ''' <summary>
    ''' The hazards document from the main window (Strumenti ▸ Pericoli): an edited hazard makes it modified; twice
    ''' a hazard is typed into the grid's new row (click, F2, text, Tab) and File ▸ Save all (UpdateItem) saves it
    ''' (the edit with the first), each once with its Statistiche row, no empty row, and leaves it unmodified.
    ''' </summary>
    <Fact>
    Public Sub DocFormEditsHazardsAndUpdateItemSavesThem()
        Dim gPericolo As Guid = Guid.NewGuid
        Dim sCI() As String = {"PA " & gPericolo.ToString, "PB " & gPericolo.ToString}
        Using f As mdiMain = MainWindow.Open()
            Try
                MainWindow.Sql("INSERT INTO norPericolo (GUID, CI, DS) VALUES (@p0, 'PER', 'prima')", gPericolo)
                MainWindow.Click(f, "mnuToolManPericoli")
                Dim frm As frmDoc = f.MdiChildren.OfType(Of frmDoc)().Single(Function(d) d.Oggetto = "norPericolo")
                Assert.False(frm.isModi)
                frm.Righe.Rows.Find(gPericolo)("DS") = "dopo"
                Assert.True(frm.isModi)
                For Each s As String In sCI
                    Dim grd As DataGridView = ClickNewRow(frm, "CI")
                    MainWindow.Invoke(grd, "ProcessDataGridViewKey", New KeyEventArgs(Keys.F2))
                    grd.EditingControl.Text = s
                    MainWindow.Invoke(grd, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Tab))
                    MainWindow.Click(f, "mnuFileSaveAll")
                    Assert.False(frm.isModi)
                Next
                Assert.Equal("dopo", MainWindow.Scalar("SELECT DS FROM norPericolo WHERE GUID = @p0", gPericolo))
                For Each s As String In sCI
                    Assert.Equal(1, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Statistiche WHERE Tabella = 'norPericolo' AND GUID IN (SELECT GUID FROM norPericolo WHERE CI = @p0)", s)))
                Next
                Assert.Equal(0, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM norPericolo WHERE CI IS NULL")))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Elimina on a hazard's row selected in Strumenti ▸ Pericoli, then Salva: that hazard is gone from the
    ''' database, the other one stays, and the grid shows no key column and keeps the focus.
    ''' </summary>
    <Fact>
    Public Sub DocFormEliminaDeletesTheSelectedRowOnSalva()
        Dim g() As Guid = {Guid.NewGuid, Guid.NewGuid}
        Using f As mdiMain = MainWindow.Open()
            Try
                For Each gP As Guid In g
                    MainWindow.Sql("INSERT INTO norPericolo (GUID, CI) VALUES (@p0, 'ELIMINA')", gP)
                Next
                MainWindow.Click(f, "mnuToolManPericoli")
                Dim frm As frmDoc = f.MdiChildren.OfType(Of frmDoc)().Single(Function(d) d.Oggetto = "norPericolo")
                Dim grd As DataGridView = CType(MainWindow.Item(frm, "grdRighe"), DataGridView)
                ' the last row, clicked on its header, holding the current cell
                frm.Seleziona(g(1))
                MainWindow.ClickCell(grd, -1, grd.CurrentRow.Index)
                MainWindow.Click(frm, "tbrDel")
                MainWindow.Click(frm, "tbrSave")
                Assert.Equal(1, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM norPericolo WHERE GUID = @p0", g(0))))
                Assert.Equal(0, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM norPericolo WHERE GUID = @p0", g(1))))
                ' the grid rebuilt hides its keys and takes the keys typed, as the first one does
                grd = CType(MainWindow.Item(frm, "grdRighe"), DataGridView)
                Assert.DoesNotContain(grd.Columns.Cast(Of DataGridViewColumn), Function(c) c.Visible AndAlso c.ValueType Is GetType(Guid))
                Assert.True(grd.Focused)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A machine's technical file as WinMan opens it: the grid's new row clicked and left blank (a section's Stato
    ''' has a default) is not saved by Salva; a section added is, and shows under the machine expanded in the archive.
    ''' </summary>
    <Fact>
    Public Sub DocFormSavesNoBlankRowOfATechnicalFileAndTheArchiveShowsItsNewSection()
        Using f As mdiMain = MainWindow.Open()
            Try
                Dim gMacchina As Guid = CType(MainWindow.Scalar("SELECT GUIDP_Macchina FROM FascicoloTecnico WHERE GUID = @p0", GruppoS10()), Guid)
                WinMan.Current.EnsureVisibleInTree("Macchina", gMacchina, False, True)
                WinMan.Current.OpenDOC(New OpenDocFormEventArgs("FascicoloTecnico", gMacchina))
                Dim frm As frmDoc = f.MdiChildren.OfType(Of frmDoc)().Single(Function(d) d.Oggetto = "FascicoloTecnico")
                ClickNewRow(frm, "CI")
                MainWindow.Click(frm, "tbrSave")
                Assert.Equal(1, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM FascicoloTecnico WHERE GUIDP_Macchina = @p0", gMacchina)))
                Dim dr As DataRow = frm.Righe.NewRow
                dr("Tipo") = "S20" : dr("CI") = "Sezione 20" : dr("NodoSX") = 3 : dr("NodoDX") = 4
                frm.Righe.Rows.Add(dr)
                MainWindow.Click(frm, "tbrSave")
                WinMan.Current.EnsureVisibleInTree("FascicoloTecnico", CType(dr("GUID"), Guid), False, False)
                Dim tv As TreeViewAdv = CType(MainWindow.Item(MainWindow.Item(f, "panArchivio"), "tvStruttura"), TreeViewAdv)
                Assert.Equal(dr("GUID"), CType(tv.SelectedNode.Tag, BaseNode).GUID)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A guest may not open the properties of a project not granted to them: OpenPRO opens nothing.
    ''' </summary>
    <Fact>
    Public Sub CheckAuthorizationRefusesAGuestAProjectNotGranted()
        TestApp.Start()
        Dim gProgetto As Guid = NuovoProgetto(NuovaAzienda(), "PRJ")
        Dim gOspite As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO Utente (GUID, CI, Password, Ruolo) VALUES (@p0, @p1, @p2, 1)", gOspite, "guest" & gOspite.ToString, clUtente.HashPassword("guest"))
        Dim dt As New DataTable
        Using da As New SqlDataAdapter("SELECT * FROM Utente WHERE GUID = @p0", BaseApp.Current.ConnectionMan.MyConnection("Tests"))
            da.SelectCommand.Parameters.AddWithValue("@p0", gOspite)
            da.Fill(dt)
        End Using
        Dim ospite As New clUtente(dt.Rows(0))
        Assert.True(ospite.Login("guest"))

        Dim admin As clUtente = clUtente.CurrentUser
        clUtente.CurrentUser = ospite
        ' a form wrongly opened is cancelled, so the test fails instead of waiting
        Dim tim As Timer = Compila("CI", Sub(c) c.Text = "X", False)
        Try
            Dim e As New OpenProFormEventArgs("Progetto", gProgetto)
            Assert.False(WinMan.Current.OpenPRO(e))
            Assert.Equal(DialogResult.None, e.FormResult)
        Finally
            tim.Dispose()
            clUtente.CurrentUser = admin
        End Try
    End Sub

    ''' <summary>
    ''' Tree requests reach the panels the main window docks at WinMan.Init: a standard added afterwards is
    ''' found by EnsureVisibleInTree only once ReloadTree has reloaded the (shown) standards panel.
    ''' </summary>
    <Fact>
    Public Sub TreeRequestsReachThePanelsDockedAtInit()
        Using f As mdiMain = MainWindow.Open()
            Try
                ' the standards panel reloads only when shown
                CType(MainWindow.Item(f, "panNormativa"), frmNormativa).Activate()
                Dim gNorma As Guid = Guid.NewGuid
                MainWindow.Sql("INSERT INTO Norma (GUID, CI, Tipo) VALUES (@p0, 'EN WinMan', 'ARM')", gNorma)
                MainWindow.Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Norma')", gNorma)

                Assert.False(WinMan.Current.EnsureVisibleInTree("Norma", gNorma, True, False))
                WinMan.Current.ReloadTree()
                Assert.True(WinMan.Current.EnsureVisibleInTree("Norma", gNorma, True, False))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' ----- The modal form that opens during azione gets risposta once -----
    Private Shared Sub Rispondi(ByVal risposta As Action(Of Form), ByVal azione As Action)
        MainWindow.Answering(Sub(frm)
                                 If frm.Tag IsNot Nothing Then Return
                                 frm.Tag = True
                                 risposta(frm)
                             End Sub, azione)
    End Sub

    ''' <summary>
    ''' File ▸ New ▸ Macchina gives no parent: the machine's project is picked in the form, and the machine is saved
    ''' under it and shown in the archive tree.
    ''' </summary>
    <Fact>
    Public Sub NewMachineFromTheMainMenuIsPlacedUnderThePickedProject()
        Dim gAzienda As Guid = Guid.NewGuid, gProgetto As Guid = Guid.NewGuid
        Dim sCI As String = "MAC " & gProgetto.ToString
        Con(Utente(enRuoliUtente.Administrator), Sub(f)
                                                     MainWindow.Sql("INSERT INTO Azienda (GUID, RagioneSociale) VALUES (@p0, 'Az'); INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Azienda')", gAzienda)
                                                     MainWindow.Sql("INSERT INTO Progetto (GUID, GUIDP_Azienda, CI, flLinea) VALUES (@p0, @p1, @p2, 0); INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Progetto')", gProgetto, gAzienda, "PRJ " & gProgetto.ToString)
                                                     Rispondi(Sub(frm)
                                                                  Dim cbo As ComboBox = CType(frm.Controls.Find("txtGUIDP_Progetto", True).Single, ComboBox)
                                                                  cbo.SelectedItem = cbo.Items.OfType(Of DataRowView).Single(Function(r) r("GUID").Equals(gProgetto))
                                                                  frm.Controls.Find("txtCI", True)(0).Text = sCI
                                                                  CType(frm.AcceptButton, Button).PerformClick()
                                                              End Sub, Sub() MainWindow.Click(f, "mnuNewMacchina"))
                                                     Assert.Equal(1, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Macchina WHERE CI = @p0 AND GUIDP_Progetto = @p1", sCI, gProgetto)))
                                                 End Sub)
    End Sub

    ''' <summary>
    ''' An operator (the users list refuses him) opens his own properties from the status bar: his role is not his
    ''' to change.
    ''' </summary>
    <Fact>
    Public Sub OperatorCannotChangeHisOwnRole()
        Dim u As clUtente = Utente(enRuoliUtente.Operator)
        Con(u, Sub(f)
                   Rispondi(Sub(frm)
                                Dim txt As Control = frm.Controls.Find("txtRuolo", True).Single
                                If txt.Enabled Then txt.Text = "5"
                                CType(frm.AcceptButton, Button).PerformClick()
                            End Sub, Sub() MainWindow.Click(f, "mnuUserProperties"))
               End Sub)
        Assert.Equal(CInt(enRuoliUtente.Operator), CInt(MainWindow.Scalar("SELECT Ruolo FROM Utente WHERE GUID = @p0", u.UserGUID)))
    End Sub

    ''' <summary>
    ''' A row with a new GUID and its Statistiche row; valori follow sColonne.
    ''' </summary>
    Private Shared Function Riga(ByVal sTabella As String, ByVal sColonne As String, ByVal ParamArray valori() As Object) As Guid
        Dim g As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO " & sTabella & " (GUID, " & sColonne & ") VALUES (@p0" & String.Concat(Enumerable.Range(1, valori.Length).Select(Function(i) ", @p" & i)) & ")", {CObj(g)}.Concat(valori).ToArray)
        MainWindow.Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, @p1)", g, sTabella)
        Return g
    End Function

    ''' <summary>
    ''' A machine of a new project with its S10 group; renders the group's GUID.
    ''' </summary>
    Private Shared Function GruppoS10() As Guid
        Dim gPr As Guid = Riga("Progetto", "GUIDP_Azienda, CI, flLinea", Riga("Azienda", "RagioneSociale", "Az 16"), "P 16", False)
        Return Riga("FascicoloTecnico", "GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", Riga("Macchina", "GUIDP_Progetto, CI, flLinea", gPr, "M 16", False), "S10", "Valutazioni", 1, 2)
    End Function

    Private Shared Function Lista(ByVal f As mdiMain, ByVal sFiltro As String) As frmMan
        Return f.MdiChildren.OfType(Of frmMan)().Single(Function(m) m.Args.Filter = sFiltro)
    End Function

    Private Shared Function Colonna(ByVal man As frmMan, ByVal sColonna As String) As String()
        Return man.Righe.Cast(Of DataRowView).Select(Function(r) r(sColonna).ToString).ToArray
    End Function

    ''' <summary>
    ''' Strumenti ▸ Norme lists the standards, and Proprietà on one reopens it in its property form.
    ''' </summary>
    <Fact>
    Public Sub StandardsListListsAStandardAndReopensItsProperties()
        Using f As mdiMain = MainWindow.Open()
            Try
                ' made by Nuovo ▸ Norma, its Tipo left empty
                Using Compila("CI", Sub(c) c.Text = "EN 16-1", True)
                    MainWindow.Click(f, "mnuNewNorma")
                End Using
                Dim g As Guid = CType(MainWindow.Scalar("SELECT GUID FROM Norma WHERE CI = 'EN 16-1'"), Guid)
                MainWindow.Click(f, "mnuToolManNorme")
                Dim man As frmMan = Lista(f, " Tipo <> 'CKL' ")
                Assert.Contains("EN 16-1", Colonna(man, "CI"))
                man.Seleziona(g)
                Dim sCI As String = Nothing
                Using Compila("CI", Sub(c) sCI = c.Text, False)
                    MainWindow.Click(man, "tbrProp")
                End Using
                Assert.Equal("EN 16-1", sCI)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Nuovo in Strumenti ▸ Check list makes a check list, listed there.
    ''' </summary>
    <Fact>
    Public Sub CheckListListsNuovoMakesACheckList()
        Using f As mdiMain = MainWindow.Open()
            Try
                MainWindow.Click(f, "mnuToolManCheckList")
                Dim man As frmMan = Lista(f, " Tipo = 'CKL' ")
                Using Compila("CI", Sub(c) c.Text = "CKL 16-2", True)
                    MainWindow.Click(man, "tbrNew")
                End Using
                Assert.Equal("CKL", MainWindow.Scalar("SELECT Tipo FROM Norma WHERE CI = 'CKL 16-2'").ToString)
                Assert.Contains("CKL 16-2", Colonna(man, "CI"))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A section made by the list of an S10 group (selected in the archive) is listed there; a hidden one is not.
    ''' </summary>
    <Fact>
    Public Sub SectionListListsTheSectionsMadeThereButNotHiddenOnes()
        Using f As mdiMain = MainWindow.Open()
            Try
                Dim gS10 As Guid = GruppoS10()
                Riga("FascicoloTecnico", "GUIDP_Macchina, Tipo, CI, Stato", MainWindow.Scalar("SELECT GUIDP_Macchina FROM FascicoloTecnico WHERE GUID = @p0", gS10), "AS2", "Nascosta", "HID")
                WinMan.Current.EnsureVisibleInTree("FascicoloTecnico", gS10, True, False)
                Dim man As frmMan = f.MdiChildren.OfType(Of frmMan)().Single(Function(m) m.Args.ObjectListed = "FascicoloTecnico")
                Using Compila("CI", Sub(c) c.Text = "Sezione 16-3", True)
                    MainWindow.Click(man, "tbrNew")
                End Using
                Assert.Equal({"Sezione 16-3"}, Colonna(man, "CI"))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A section chosen in the archive opens its machine's technical file (GUIDSEL) with that section's row current.
    ''' </summary>
    <Fact>
    Public Sub SectionChosenIsTheCurrentRowOfItsTechnicalFile()
        Using f As mdiMain = MainWindow.Open()
            Try
                Dim gMacchina As Guid = CType(MainWindow.Scalar("SELECT GUIDP_Macchina FROM FascicoloTecnico WHERE GUID = @p0", GruppoS10()), Guid)
                Dim gSezione As Guid = Riga("FascicoloTecnico", "GUIDP_Macchina, Tipo, CI", gMacchina, "AS2", "Sezione 16-6")
                Dim e As New OpenDocFormEventArgs("FascicoloTecnico", gMacchina) With {.Parameters = New Dictionary(Of String, Object) From {{"GUIDSEL", gSezione}}}
                WinMan.Current.OpenDOC(e)
                Dim doc As frmDoc = f.MdiChildren.OfType(Of frmDoc)().Single(Function(d) d.Oggetto = "FascicoloTecnico")
                Dim grd As DataGridView = CType(MainWindow.Item(doc, "grdRighe"), DataGridView)
                Assert.Equal(gSezione, CType(grd.CurrentRow.DataBoundItem, DataRowView)("GUID"))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The archive panel's Nuovo on an S10 group makes a section with the current directive's code AS2.
    ''' </summary>
    <Fact>
    Public Sub ArchiveNuovoOnAGroupUsesTheCurrentDirectivesCode()
        Using f As mdiMain = MainWindow.Open()
            Try
                WinMan.Current.EnsureVisibleInTree("FascicoloTecnico", GruppoS10(), False, False)
                Using Compila("CI", Sub(c) c.Text = "Sezione 16-4", True)
                    CType(MainWindow.Item(f, "panArchivio"), frmArchivio).Nuovo()
                End Using
                Assert.Equal("AS2", MainWindow.Scalar("SELECT Tipo FROM FascicoloTecnico WHERE CI = 'Sezione 16-4'"))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Apri on a standard found by the search box selects it in the standards list, a new one and one already open.
    ''' </summary>
    <Fact>
    Public Sub SearchApriSelectsTheStandardInTheStandardsList()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Con(Nothing, Sub(f)
                         Dim gNorme() As Guid = {"A", "B", "C"}.Select(Function(s) HomeTests.Norma("EN " & s & sId, "")).ToArray
                         MainWindowDataTests.Cerca(f, sId)
                         Dim g As absHomeGenerator = HomeTests.Generatore(f.MdiChildren.OfType(Of frmHomeSearch).Single)
                         HomeTests.Attendi(Function() g("results").Contains(gNorme(2).ToString))
                         For Each gN As Guid In {gNorme(1), gNorme(2)}
                             Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(g("results"), "<a href=""([^""]*" & gN.ToString & "[^""]*)"">Apri</a>")
                             Assert.True(g.Navigate(New Uri(Net.WebUtility.HtmlDecode(m.Groups(1).Value))))
                             Dim grd As DataGridView = CType(MainWindow.Item(Lista(f, " Tipo <> 'CKL' "), "grdRighe"), DataGridView)
                             Assert.Equal(gN, CType(grd.SelectedRows.Cast(Of DataGridViewRow).Single.DataBoundItem, DataRowView)("GUID"))
                         Next
                     End Sub)
    End Sub

    ''' <summary>
    ''' The company list, given again, shows a company made by File ▸ New ▸ Azienda, and brought forward from the
    ''' Finestra menu one made meanwhile; one made by its own Nuovo shows in the archive tree, and leaves it by its
    ''' Elimina. The machine list of a project selected in the archive shows a machine made by the archive's Nuovo.
    ''' </summary>
    <Fact>
    Public Sub OpenListsShowTheRowsMadeElsewhereAndTheirChangesReachTheTree()
        Using f As mdiMain = MainWindow.Open()
            Try
                MainWindow.Click(f, "mnuFileManage")
                Dim man As frmMan = Lista(f, String.Empty)
                Using Compila("RagioneSociale", Sub(c) c.Text = "Az 16-5a", True)
                    MainWindow.Click(f, "mnuNewAzienda")
                End Using
                MainWindow.Click(f, "mnuFileManage")
                Assert.Contains("Az 16-5a", Colonna(man, "RagioneSociale"))
                Dim finestra = Sub(frm As Form) CType(MainWindow.Item(f, "mnuWindow"), ToolStripMenuItem).DropDownItems.OfType(Of ToolStripMenuItem).Last(Function(v) v.Text.EndsWith(frm.Text)).PerformClick()
                finestra(f.MdiChildren.OfType(Of frmHome).Single)
                Riga("Azienda", "RagioneSociale", "Az 22-3b")
                finestra(man)
                Assert.Contains("Az 22-3b", Colonna(man, "RagioneSociale"))

                Using Compila("RagioneSociale", Sub(c) c.Text = "Az 16-5b", True)
                    MainWindow.Click(man, "tbrNew")
                End Using
                Dim tv As TreeViewAdv = CType(MainWindow.Item(MainWindow.Item(f, "panArchivio"), "tvStruttura"), TreeViewAdv)
                Assert.Contains("Az 16-5b", tv.Root.Children.Select(Function(n) CType(n.Tag, BaseNode).Text))
                man.Seleziona(CType(MainWindow.Scalar("SELECT GUID FROM Azienda WHERE RagioneSociale = 'Az 16-5b'"), Guid))
                MainWindow.Answering(Sub(frm) frm.DialogResult = DialogResult.Yes, Sub() MainWindow.Click(man, "tbrDel"))
                Assert.DoesNotContain("Az 16-5b", tv.Root.Children.Select(Function(n) CType(n.Tag, BaseNode).Text))

                ' the project of a machine shown in the archive, selected there
                WinMan.Current.EnsureVisibleInTree("Macchina", CType(MainWindow.Scalar("SELECT GUIDP_Macchina FROM FascicoloTecnico WHERE GUID = @p0", GruppoS10()), Guid), False, False)
                tv.SelectedNode = tv.SelectedNode.Parent
                Dim macchine As frmMan = f.MdiChildren.OfType(Of frmMan)().Single(Function(m) m.Args.ObjectListed = "Macchina")
                Using Compila("CI", Sub(c) c.Text = "M 22-3c", True)
                    CType(MainWindow.Item(f, "panArchivio"), frmArchivio).Nuovo()
                End Using
                Assert.Equal({"M 16", "M 22-3c"}, Colonna(macchine, "CI"))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

End Class
