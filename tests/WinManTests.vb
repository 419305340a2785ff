Imports System.Data.SqlClient
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' The window manager's PRO, MAN and DOC forms, opened from the main window and its panels as the program
''' opens them, against the SQL Server stand-in.
''' </summary>
Public Class WinManTests

    Private Shared Function Sql(ByVal sSQL As String, ByVal ParamArray args() As Object) As Object
        Return MainWindow.Scalar(sSQL, args)
    End Function

    ''' <summary>
    ''' A company with its Statistiche row, as the program saves them.
    ''' </summary>
    Private Shared Function NuovaAzienda() As Guid
        Dim g As Guid = Guid.NewGuid
        Sql("INSERT INTO Azienda (GUID, RagioneSociale) VALUES (@p0, @p1)", g, "Az " & g.ToString)
        Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Azienda')", g)
        Return g
    End Function

    Private Shared Function NuovoProgetto(ByVal gAzienda As Guid, ByVal sCI As String) As Guid
        Dim g As Guid = Guid.NewGuid
        Sql("INSERT INTO Progetto (GUID, GUIDP_Azienda, CI, flLinea) VALUES (@p0, @p1, @p2, 0)", g, gAzienda, sCI)
        Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Progetto')", g)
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
                Dim iStatistiche As Integer = CInt(Sql("SELECT COUNT(*) FROM Statistiche"))

                Compila("CI", Sub(c) c.Text = sCI, False)
                panArchivio.Nuovo("Macchina", dicPara)
                Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Macchina WHERE GUIDP_Progetto = @p0", gProgetto)))
                Assert.Equal(iStatistiche, CInt(Sql("SELECT COUNT(*) FROM Statistiche")))

                Compila("CI", Sub(c) c.Text = sCI, True)
                panArchivio.Nuovo("Macchina", dicPara)
                Dim gMacchina As Guid = CType(Sql("SELECT GUID FROM Macchina WHERE GUIDP_Progetto = @p0 AND CI = @p1", gProgetto, sCI), Guid)
                Assert.Equal("Macchina", Sql("SELECT Tabella FROM Statistiche WHERE GUID = @p0", gMacchina))
                Assert.Equal("admin", Sql("SELECT UtenteCreazioneCI FROM Statistiche WHERE GUID = @p0", gMacchina))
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
    ''' The hazards document from the main window (Strumenti ▸ Pericoli): an edited hazard and one typed into
    ''' the grid's new row make it modified; File ▸ Save all (UpdateItem) saves both, the new one with its GUID
    ''' and Statistiche row and not the empty new row after it, and leaves it unmodified.
    ''' </summary>
    <Fact>
    Public Sub DocFormEditsHazardsAndUpdateItemSavesThem()
        Dim gPericolo As Guid = Guid.NewGuid
        Using f As mdiMain = MainWindow.Open()
            Try
                Sql("INSERT INTO norPericolo (GUID, CI, DS) VALUES (@p0, 'PER', 'prima')", gPericolo)
                MainWindow.Click(f, "mnuToolManPericoli")
                Dim frm As frmDoc = f.MdiChildren.OfType(Of frmDoc)().Single(Function(d) d.Oggetto = "norPericolo")
                Assert.False(frm.isModi)
                frm.Righe.Rows.Find(gPericolo)("DS") = "dopo"
                ' a row typed into the grid's new row, and the next new row left empty
                Dim cm As CurrencyManager = CType(frm.BindingContext(frm.Righe), CurrencyManager)
                cm.AddNew()
                Dim gNuovo As Guid = CType(CType(cm.Current, DataRowView)("GUID"), Guid)
                CType(cm.Current, DataRowView)("CI") = "NUOVO"
                cm.AddNew()
                Assert.True(frm.isModi)

                MainWindow.Click(f, "mnuFileSaveAll")
                Assert.False(frm.isModi)
                Assert.Equal("dopo", Sql("SELECT DS FROM norPericolo WHERE GUID = @p0", gPericolo))
                Assert.Equal("NUOVO", Sql("SELECT CI FROM norPericolo WHERE GUID = @p0", gNuovo))
                Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM norPericolo WHERE CI IS NULL")))
                Assert.Equal("norPericolo", Sql("SELECT Tabella FROM Statistiche WHERE GUID = @p0", gNuovo))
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
        Sql("INSERT INTO Utente (GUID, CI, Password, Ruolo) VALUES (@p0, @p1, @p2, 1)", gOspite, "guest" & gOspite.ToString, clUtente.HashPassword("guest"))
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
                Sql("INSERT INTO Norma (GUID, CI, Tipo) VALUES (@p0, 'EN WinMan', 'ARM')", gNorma)
                Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Norma')", gNorma)

                Assert.False(WinMan.Current.EnsureVisibleInTree("Norma", gNorma, True, False))
                WinMan.Current.ReloadTree()
                Assert.True(WinMan.Current.EnsureVisibleInTree("Norma", gNorma, True, False))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

End Class
