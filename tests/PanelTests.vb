Imports System.Data.SqlClient
Imports System.Reflection
Imports Aga.Controls.Tree
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine.Core.UI.Tree
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Macchine.Core.Files.Sharing
Imports System.IO

''' <summary>
''' The docked panels against the stand-in database: an archive (two companies, a project with a
''' line, its component and a machine with technical-file nodes), standards and check lists.
''' </summary>
Public Class PanelTests

    ''' <summary>
    ''' Fixed keys for the seeded archive rows, made once per run; the panels name their tree nodes
    ''' by these GUIDs as text, so the asserts compare with gXxx.ToString.
    ''' </summary>
    Friend Shared ReadOnly gAz1 As Guid = Guid.NewGuid, gAz2 As Guid = Guid.NewGuid, gPr As Guid = Guid.NewGuid
    Friend Shared ReadOnly gLinea As Guid = Guid.NewGuid, gComp As Guid = Guid.NewGuid, gMac As Guid = Guid.NewGuid
    Friend Shared ReadOnly gS10 As Guid = Guid.NewGuid, gAS2a As Guid = Guid.NewGuid, gAS2b As Guid = Guid.NewGuid
    Friend Shared ReadOnly gS20 As Guid = Guid.NewGuid, gFTComp As Guid = Guid.NewGuid
    ''' <summary>
    ''' Set by the first Seed so the archive rows go in once per process; the tests share one
    ''' database and run one at a time.
    ''' </summary>
    Private Shared boSeed As Boolean

    Friend Shared Sub Esegui(ByVal sql As String, ParamArray valori() As Object)
        Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Tests")
            cn.Open()
            Dim cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To valori.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(valori(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Shared Sub Riga(ByVal sTabella As String, ByVal sColonne As String, ParamArray valori() As Object)
        Dim par As String = String.Join(", ", Enumerable.Range(0, valori.Length).Select(Function(i) "@p" & i))
        Esegui("INSERT INTO " & sTabella & " (" & sColonne & ") VALUES (" & par & ")", valori)
        Esegui("INSERT INTO Statistiche (GUID, Tabella, dtModifica) VALUES (@p0, @p1, @p2)", valori(0), sTabella, Date.Now)
    End Sub

    Friend Shared Sub Seed()
        ' Starting the application before the guard gives every caller a logged-in user even when
        ' the rows already exist.
        TestApp.Start()
        If boSeed Then Return
        boSeed = True
        Riga("Azienda", "GUID, RagioneSociale", gAz1, "!Panels Alfa")
        Riga("Azienda", "GUID, RagioneSociale", gAz2, "!Panels Beta")
        Riga("Progetto", "GUID, GUIDP_Azienda, CI, flLinea", gPr, gAz1, "P-100", False)
        Riga("Macchina", "GUID, GUIDP_Progetto, CI, flLinea", gLinea, gPr, "A Linea", True)
        Riga("Macchina", "GUID, GUIDP_Progetto, GUIDP_Macchina, CI, flLinea", gComp, gPr, gLinea, "Componente", False)
        Riga("Macchina", "GUID, GUIDP_Progetto, CI, flLinea", gMac, gPr, "B Macchina", False)
        ' The NodoSX and NodoDX values put S10 (1 to 6) around the two AS2 sections (2 to 3 and 4
        ' to 5), with S20 after it (7 to 8); the rows go in in a different order from these
        ' values.
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gS20, gMac, "S20", "Dichiarazioni", 7, 8)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gS10, gMac, "S10", "Valutazioni", 1, 6)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gAS2b, gMac, "AS2", "Seconda", 4, 5)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gAS2a, gMac, "AS2", "Prima", 2, 3)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gFTComp, gComp, "S10", "Valutazioni", 1, 2)
    End Sub

    ''' <summary>
    ''' Reads a control through its property by reflection, public or not; a name with no such
    ''' property makes GetProperty return Nothing, and the call then throws NullReferenceException.
    ''' </summary>
    Friend Shared Function Ctl(ByVal frm As Object, ByVal sNome As String) As Object
        Return frm.GetType().GetProperty(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(frm, Nothing)
    End Function

    Friend Shared ReadOnly gArm1 As Guid = Guid.NewGuid, gArm2 As Guid = Guid.NewGuid, gDir As Guid = Guid.NewGuid
    Friend Shared ReadOnly gCkl1 As Guid = Guid.NewGuid, gCkl2 As Guid = Guid.NewGuid
    ''' <summary>
    ''' Guards SeedNorme as boSeed guards Seed; SeedNorme calls Seed first, so the archive rows are
    ''' also there.
    ''' </summary>
    Private Shared boNorme As Boolean

    Private Shared Sub SeedNorme()
        Seed()
        If boNorme Then Return
        boNorme = True
        Riga("Norma", "GUID, CI, Tipo", gArm1, "EN ISO 12100", "ARM")
        Riga("Norma", "GUID, CI, Tipo", gArm2, "EN 60204-1", "ARM")
        Riga("Norma", "GUID, CI, Tipo", gDir, "2006/42/CE", "DIR")
        ' Check lists are Norma rows of Tipo CKL, and their TipoCheckList is the category the
        ' check-list tree groups them under.
        Riga("Norma", "GUID, CI, Tipo, TipoCheckList", gCkl1, "Presse idrauliche", "CKL", "Presse")
        Riga("Norma", "GUID, CI, Tipo, TipoCheckList", gCkl2, "Robot", "CKL", "Robotica")
    End Sub

    ''' <summary>
    ''' Names of the direct children only, one level down.
    ''' </summary>
    Private Shared Function Figli(ByVal n As TreeNode) As String()
        Return n.Nodes.Cast(Of TreeNode).Select(Function(c) c.Name).ToArray
    End Function

    <Fact>
    Public Sub StandardsTreeGroupsByTypeAndOpensTypesAndStandards()
        SeedNorme()
        Dim aperture As New List(Of OpenFormEventArgs)
        Dim frm As New frmNormativa
        AddHandler frm.eOpenForm, Sub(s, e) aperture.Add(e)
        frm.Show()
        Dim tv As TreeView = CType(Ctl(frm, "tvNormativa"), TreeView)

        Dim arm As TreeNode = tv.Nodes("ARM")
        Assert.Equal("Norma armonizzata", arm.Text)
        ' Only the two seeded ARM standards are kept, because the group can hold others; EN
        ' 60204-1 comes before EN ISO 12100, which is their order by CI.
        Assert.Equal({gArm2.ToString, gArm1.ToString}, Figli(arm).Where(Function(s) s = gArm1.ToString Or s = gArm2.ToString).ToArray)
        Assert.Contains(gDir.ToString, Figli(tv.Nodes("DIR")))
        ' CKL rows get no group in this tree.
        Assert.False(tv.Nodes.ContainsKey("CKL"))

        ' Selecting a node raises eOpenForm before the next line runs, so aperture.Last belongs to
        ' that selection: a type node gives a manager filtered on Tipo, and a standard node gives
        ' a document for its GUID.
        tv.SelectedNode = arm
        Dim man As OpenManFormEventArgs = CType(aperture.Last, OpenManFormEventArgs)
        Assert.Equal("Norma", man.Object)
        Assert.Equal(" Tipo = 'ARM' ", man.Filter)
        tv.SelectedNode = arm.Nodes(gArm1.ToString)
        Assert.IsType(Of OpenDocFormEventArgs)(aperture.Last)
        Assert.Equal(gArm1, aperture.Last.GUID)

        ' a standard added or deleted behind the panel's back shows after a reload
        Dim g As Guid = Guid.NewGuid
        Riga("Norma", "GUID, CI, Tipo", g, "EN 999", "TEC")
        ' Both the "Norma" table name and "*" reload the tree; the second form is used after the
        ' delete.
        frm.ReloadTree("Norma", Guid.Empty)
        Assert.Contains(g.ToString, Figli(tv.Nodes("TEC")))
        Esegui("DELETE FROM Norma WHERE GUID = @p0", g)
        frm.ReloadTree("*", Guid.Empty)
        ' Find with True searches every level, so the deleted standard is absent from all groups.
        Assert.Empty(tv.Nodes.Find(g.ToString, True))
        frm.Close()
    End Sub

    <Fact>
    Public Sub CheckListTreeGroupsByCategory()
        SeedNorme()
        Dim aperture As New List(Of OpenFormEventArgs)
        Dim frm As New frmCheckList
        AddHandler frm.eOpenForm, Sub(s, e) aperture.Add(e)
        frm.Show()
        Dim tv As TreeView = CType(Ctl(frm, "tvCheckList"), TreeView)

        Assert.Contains(gCkl1.ToString, Figli(tv.Nodes("Presse")))
        Assert.Contains(gCkl2.ToString, Figli(tv.Nodes("Robotica")))
        ' Harmonised standards appear nowhere in the check-list tree.
        Assert.Empty(tv.Nodes.Find(gArm1.ToString, True))

        tv.SelectedNode = tv.Nodes("Robotica")
        ' A category node opens the manager filtered on TipoCheckList instead of Tipo.
        Assert.Equal(" TipoCheckList = 'Robotica' ", CType(aperture.Last, OpenManFormEventArgs).Filter)
        tv.SelectedNode = tv.Nodes("Presse").Nodes(gCkl1.ToString)
        Assert.IsType(Of OpenDocFormEventArgs)(aperture.Last)
        Assert.Equal(gCkl1, aperture.Last.GUID)
        frm.Close()
    End Sub

    <Fact>
    Public Sub FileSharingListsFiltersPausesAndResumesTransfers()
        TestApp.Start()
        ' A fresh pair of folders for each run, the shared one named as the local one plus "c".
        Dim sLoc As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N")), sCond As String = sLoc & "c"
        IO.Directory.CreateDirectory(sLoc)
        IO.Directory.CreateDirectory(sCond)
        ' 200001 bytes of seeded random data, so the finished upload can be compared byte for
        ' byte; the file to download is all zeros.
        Dim dati(200000) As Byte
        Call New Random(1).NextBytes(dati)
        IO.File.WriteAllBytes(IO.Path.Combine(sLoc, "manuale.pdf"), dati)
        IO.File.WriteAllBytes(IO.Path.Combine(sCond, "schema.dwg"), New Byte(200000) {})
        Dim frm As New frmFileSharing
        frm.Show()
        Dim traffic As clFileSharingTraffic = clFileSharingConnectionManager.Traffic
        ' Pausing before Sincronizza keeps the queued transfers still until the test steps them
        ' with Avanza.
        traffic.PauseAll()
        traffic.Sincronizza(sLoc, sCond)
        Dim grid As ListView = CType(Ctl(frm, "grdTransfer"), ListView)
        ' Reads the grid again on each call, because changing the tab changes the items shown.
        Dim righe = Function() grid.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray

        ' the last transfer queued was a download, which brought its tab forward
        Assert.Contains("schema.dwg", righe())
        ' The upload is hidden while the download tab is in front; the upload tab then hides the
        ' download.
        Assert.DoesNotContain("manuale.pdf", righe())
        Dim tab As Jallavik.Framework.UI.Tabs.TabStrip = CType(Ctl(frm, "tabFilter"), Jallavik.Framework.UI.Tabs.TabStrip)
        tab.SelectedTab = CType(Ctl(frm, "pagUpload"), Jallavik.Framework.UI.Tabs.TabStripButton)
        Assert.DoesNotContain("schema.dwg", righe())

        Dim item As ListViewItem = grid.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "manuale.pdf")
        ' Clearing Selected first means the next read depends on the grid's selection setting it.
        traffic.Selected = Nothing
        item.Selected = True
        Dim riga As DataRow = traffic.Selected
        Assert.Equal("manuale.pdf", riga("File"))
        Assert.True(CType(Ctl(frm, "buPause"), ToolStripItem).Visible)
        CType(Ctl(frm, "buPause"), ToolStripItem).PerformClick()
        traffic.Avanza()
        ' State 6 is what Pause leaves, and Avanza then moves no bytes.
        Assert.Equal(6, CInt(riga("State")))
        Assert.Equal(0L, CLng(riga("Trasferiti")))

        CType(Ctl(frm, "buPlayAll"), ToolStripItem).PerformClick()
        ' Play All sets the row to 4; after one step, Shut Down brings it back to 6.
        Assert.Equal(4, CInt(riga("State")))
        traffic.Avanza()
        CType(Ctl(frm, "buShutDown"), ToolStripItem).PerformClick()
        Assert.Equal(6, CInt(riga("State")))
        ' after Play All, Pause acts on the row still selected, not on the download started last
        CType(Ctl(frm, "buPlayAll"), ToolStripItem).PerformClick()
        CType(Ctl(frm, "buPause"), ToolStripItem).PerformClick()
        Assert.Equal(6, CInt(riga("State")))
        ' The download still holds 4, so Pause acted only on the selected upload.
        Assert.Equal(4, CInt(traffic.DataSource.Tables("Traffic").Select("File = 'schema.dwg'")(0)("State")))
        CType(Ctl(frm, "buPlay"), ToolStripItem).PerformClick()
        ' Ten steps finish the upload here: the row ends at State 5 and the shared copy equals the
        ' data.
        For i As Integer = 1 To 10
            traffic.Avanza()
        Next
        Assert.Equal(5, CInt(riga("State")))
        Assert.Equal(dati, IO.File.ReadAllBytes(IO.Path.Combine(sCond, "manuale.pdf")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ACompletedCopyIsNotCopiedBackAtTheNextSynchronisation()
        TestApp.Start()
        Dim sLoc As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N")), sCond As String = sLoc & "c"
        Directory.CreateDirectory(sCond)
        Directory.CreateDirectory(sLoc)
        ' written until its time holds a part finer than the microseconds Mono sets on the copy
        Do
            File.WriteAllText(Path.Combine(sLoc, "scheda.txt"), "x")
        Loop While File.GetLastWriteTimeUtc(Path.Combine(sLoc, "scheda.txt")).Ticks Mod 10 = 0
        Dim traffic As clFileSharingTraffic = clFileSharingConnectionManager.Traffic
        ' Counts only the Traffic rows whose Origine starts with this run's folder, so rows from
        ' other tests are not counted.
        Dim righe = Function() traffic.DataSource.Tables("Traffic").Select("Origine LIKE '" & sLoc & "%'").Length
        traffic.Sincronizza(sLoc, sCond)
        traffic.Avanza()
        Assert.Equal(1, righe())
        ' the copy takes its origin's time, to the microsecond
        Assert.Equal(File.GetLastWriteTimeUtc(Path.Combine(sLoc, "scheda.txt")).Ticks \ 10, File.GetLastWriteTimeUtc(Path.Combine(sCond, "scheda.txt")).Ticks \ 10)
        ' The count stays at one, so the copy, whose time matches to the microsecond, is not
        ' queued back.
        traffic.Sincronizza(sLoc, sCond)
        Assert.Equal(1, righe())
    End Sub

End Class
