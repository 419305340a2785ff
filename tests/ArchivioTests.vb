' Tests for the archive panel. Each test seeds the shared archive through PanelTests, opens its
' own frmArchivio and reaches the tvStruttura tree by control name. It expands or selects
' TreeNodeAdv nodes and checks the BaseNode in each Tag, the open requests the form raises
' (collected by NuovoArchivio), and the stored settings. The helpers only forward to PanelTests,
' so these tests use that class's GUIDs and rows. Each test closes its form at the end.
Imports System.Data.SqlClient
Imports System.Reflection
Imports Aga.Controls.Tree
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine.Core.UI.Tree
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' The archive panel (frmArchivio) on the archive PanelTests seeds.
''' </summary>
Public Class ArchivioTests

    ''' <summary>
    ''' These GUIDs are read from PanelTests so that node lookups match the rows PanelTests.Seed
    ''' writes.
    ''' </summary>
    Private Shared ReadOnly gAz1 As Guid = PanelTests.gAz1, gAz2 As Guid = PanelTests.gAz2, gPr As Guid = PanelTests.gPr
    Private Shared ReadOnly gLinea As Guid = PanelTests.gLinea, gComp As Guid = PanelTests.gComp, gMac As Guid = PanelTests.gMac
    Private Shared ReadOnly gS10 As Guid = PanelTests.gS10, gAS2a As Guid = PanelTests.gAS2a, gAS2b As Guid = PanelTests.gAS2b

    Private Shared Sub Seed()
        PanelTests.Seed()
    End Sub

    Private Shared Function Ctl(ByVal frm As Object, ByVal sNome As String) As Object
        Return PanelTests.Ctl(frm, sNome)
    End Function

    Private Shared Sub Esegui(ByVal sql As String, ParamArray valori() As Object)
        PanelTests.Esegui(sql, valori)
    End Sub

    Private Shared Sub Riga(ByVal sTabella As String, ByVal sColonne As String, ParamArray valori() As Object)
        PanelTests.Riga(sTabella, sColonne, valori)
    End Sub

    ''' <summary>
    ''' First only searches children that are already loaded, so the parent must be expanded first.
    ''' It throws when no child has the GUID, and a missing node fails the test at that point.
    ''' </summary>
    Private Shared Function Nodo(ByVal n As TreeNodeAdv, ByVal g As Guid) As TreeNodeAdv
        Return n.Children.First(Function(c) CType(c.Tag, BaseNode).GUID = g)
    End Function

    ''' <summary>
    ''' The texts come back in tree order, so the array assertions check the sort order as well as
    ''' the content.
    ''' </summary>
    Private Shared Function Testi(ByVal n As TreeNodeAdv) As String()
        Return n.Children.Select(Function(c) CType(c.Tag, BaseNode).Text).ToArray
    End Function

    ''' <summary>
    ''' Every open request the form raises is added to aperture. Pro-form requests are given an OK
    ''' result, so the form goes on as if the user had confirmed the dialog (the New test relies on
    ''' this to have the tree read again).
    ''' </summary>
    Private Function NuovoArchivio(ByVal aperture As List(Of OpenFormEventArgs)) As frmArchivio
        Dim frm As New frmArchivio
        AddHandler frm.eOpenForm, Sub(s, e)
                                      aperture.Add(e)
                                      If TypeOf e Is OpenProFormEventArgs Then CType(e, OpenProFormEventArgs).FormResult = DialogResult.OK
                                  End Sub
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub ArchiveExpandsCompaniesProjectsMachinesComponentsAndTechnicalFile()
        Seed()
        Dim frm As frmArchivio = NuovoArchivio(New List(Of OpenFormEventArgs))
        Dim tv As TreeViewAdv = CType(Ctl(frm, "tvStruttura"), TreeViewAdv)

        Dim az As TreeNodeAdv = Nodo(tv.Root, gAz1)
        ' The two seeded companies must be listed with company 1 ahead of company 2.
        Assert.True(az.Index < Nodo(tv.Root, gAz2).Index)
        az.Expand()
        Dim pr As TreeNodeAdv = Nodo(az, gPr)
        pr.Expand()
        Assert.Equal({"A Linea", "B Macchina"}, Testi(pr))

        Dim linea As TreeNodeAdv = Nodo(pr, gLinea)
        linea.Expand()
        ' Under a line, the first child is the component-list group node, not an entity row, so it
        ' is checked through its GroupName.
        Dim lst As TreeNodeAdv = linea.Children(0)
        Assert.Equal("ListaComponenti", CType(lst.Tag, BaseNode).GroupName)
        lst.Expand()
        Assert.Equal({"Componente"}, Testi(lst))

        Dim mac As TreeNodeAdv = Nodo(pr, gMac)
        mac.Expand()
        ' The machine's children are group nodes named after the technical file section types, in
        ' this order.
        Assert.Equal({"S10", "S20"}, mac.Children.Select(Function(c) CType(c.Tag, BaseNode).GroupName).ToArray)
        Dim s10 As TreeNodeAdv = mac.Children(0)
        s10.Expand()
        Assert.Equal({"Prima", "Seconda"}, Testi(s10))
        ' The first entry under a section group is an ordered technical-file node at depth 1.
        Assert.Equal(1, CType(s10.Children(0).Tag, NodeOrderedFT).Depth)
        frm.Close()
    End Sub

    <Fact>
    Public Sub GuestSeesTheCountOfHisProjectsAndEditsOnlyThem()
        Seed()
        Dim gGuest As Guid = Guid.NewGuid
        ' The guest user gets a single authorization row, tied only to project gPr, so every other
        ' object is outside its rights.
        Esegui("INSERT INTO Utente (GUID, CI, Ruolo) VALUES (@p0, @p1, 1)", gGuest, "ospite" & gGuest.ToString("N"))
        Esegui("INSERT INTO UtenteAutorizzazione (GUID, GUIDP_Utente, ID, GUIDOggetto, Valore) VALUES (@p0, @p1, 1100, @p2, 255)", Guid.NewGuid, gGuest, gPr)
        Dim admin As clUtente = clUtente.CurrentUser
        Dim dt As New DataTable
        ' The row is read back through the "Tests" connection, so that clUtente is built from the
        ' same columns the application loads.
        Using da As New SqlDataAdapter("SELECT * FROM Utente WHERE GUID = @GUID", BaseApp.Current.ConnectionMan.MyConnection("Tests"))
            da.SelectCommand.Parameters.AddWithValue("@GUID", gGuest)
            da.Fill(dt)
        End Using
        Dim guest As New clUtente(dt.Rows(0))
        Assert.True(guest.Login(""))
        ' The current user is swapped for the whole panel lifetime; the Finally puts the admin
        ' back so later tests do not run as the guest.
        clUtente.CurrentUser = guest
        Try
            Dim frm As frmArchivio = NuovoArchivio(New List(Of OpenFormEventArgs))
            Dim tv As TreeViewAdv = CType(Ctl(frm, "tvStruttura"), TreeViewAdv)
            Dim az1 As BaseNode = CType(Nodo(tv.Root, gAz1).Tag, BaseNode)
            ' MoreData carries the number of visible projects as text: "1" for the company holding
            ' gPr and "0" for the other one. The company node itself is read-only for the guest.
            Assert.Equal("1", az1.MoreData)
            Assert.Equal(BaseNode.UserAllowedOperationEnum.ReadOnly, az1.UserAllowedOperation)
            Assert.Equal("0", CType(Nodo(tv.Root, gAz2).Tag, BaseNode).MoreData)
            Nodo(tv.Root, gAz1).Expand()
            ' Only the authorized project is writable by the guest.
            Assert.Equal(BaseNode.UserAllowedOperationEnum.WriteClose, CType(Nodo(Nodo(tv.Root, gAz1), gPr).Tag, BaseNode).UserAllowedOperation)
            Assert.False(CType(Ctl(frm, "mnuNewAzienda"), ToolStripMenuItem).Enabled)
            frm.Close()
        Finally
            clUtente.CurrentUser = admin
        End Try
    End Sub

    <Fact>
    Public Sub SelectingNodesRaisesTheOpenRequestsOfTheirKind()
        Seed()
        Dim aperture As New List(Of OpenFormEventArgs)
        Dim home As String = Nothing
        Dim frm As frmArchivio = NuovoArchivio(aperture)
        ' eOpenHome passes an id and a second value; they are recorded as "id/value" so a single
        ' assertion can check both.
        AddHandler frm.eOpenHome, Sub(s, p) home = s & "/" & p
        Dim tv As TreeViewAdv = CType(Ctl(frm, "tvStruttura"), TreeViewAdv)

        Dim az As TreeNodeAdv = Nodo(tv.Root, gAz1)
        tv.SelectedNode = az
        ' Selecting a company raises a list request for its projects, with the company GUID as the
        ' GUIDP parameter.
        Dim man As OpenManFormEventArgs = CType(aperture.Last, OpenManFormEventArgs)
        Assert.Equal("Progetto", man.ObjectListed)
        Assert.Equal(gAz1, man.Parameters("GUIDP"))

        az.Expand()
        Dim pr As TreeNodeAdv = Nodo(az, gPr)
        pr.Expand()
        tv.SelectedNode = Nodo(pr, gMac)
        ' Selecting a machine opens its home instead of raising a list request.
        Assert.Equal(gMac.ToString & "/0", home)

        Nodo(pr, gMac).Expand()
        Dim s10 As TreeNodeAdv = Nodo(Nodo(pr, gMac), gS10)
        tv.SelectedNode = s10
        man = CType(aperture.Last, OpenManFormEventArgs)
        Assert.Equal("FascicoloTecnico", man.ObjectListed)
        Assert.Equal(gMac, man.Parameters("GUIDP"))
        ' Selecting section group S10 lists the machine's technical file with a filter that names
        ' the AS1 type.
        Assert.Contains("AS1", man.Filter)

        s10.Expand()
        tv.SelectedNode = Nodo(s10, gAS2a)
        ' Selecting a leaf under the section raises a request for the DOCFTAS object with that
        ' leaf's GUID.
        Assert.Equal("DOCFTAS", aperture.Last.Object)
        Assert.Equal(gAS2a, aperture.Last.GUID)

        ' New on a project creates a machine in it, and the tree is read again on OK
        tv.SelectedNode = pr
        ' PerformButtonClick fires the main part of the split button, not its drop-down.
        CType(Ctl(frm, "buNew"), ToolStripSplitButton).PerformButtonClick()
        Assert.IsType(Of OpenProFormEventArgs)(aperture.Last)
        Assert.Equal("Macchina", aperture.Last.Object)
        Assert.Equal(gPr, aperture.Last.Parameters("GUIDP"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ReloadTreeShowsARowAddedBehindItsBack()
        Seed()
        Dim frm As frmArchivio = NuovoArchivio(New List(Of OpenFormEventArgs))
        Dim tv As TreeViewAdv = CType(Ctl(frm, "tvStruttura"), TreeViewAdv)
        Dim az As TreeNodeAdv = Nodo(tv.Root, gAz2)
        az.Expand()
        Dim g As Guid = Guid.NewGuid
        Riga("Progetto", "GUID, GUIDP_Azienda, CI, flLinea", g, gAz2, "P-200", False)
        ' With no arguments the whole tree is reloaded. The node az that was fetched before the
        ' reload must still be valid, and it must show the project inserted directly into the
        ' database.
        frm.ReloadTree()
        Assert.Equal({"P-200"}, Testi(az))
        Esegui("DELETE FROM Progetto WHERE GUID = @p0", g)
        ' The targeted reload for a Progetto row that has been deleted must remove that row's
        ' node.
        frm.ReloadTree("Progetto", g)
        Assert.Empty(az.Children)
        frm.Close()
    End Sub

    <Fact>
    Public Sub EnsureVisibleInTreeFindsMachinesNotYetLoaded()
        Seed()
        Dim aperture As New List(Of OpenFormEventArgs)
        Dim frm As frmArchivio = NuovoArchivio(aperture)
        Dim tv As TreeViewAdv = CType(Ctl(frm, "tvStruttura"), TreeViewAdv)

        ' The machine node is not loaded yet, so EnsureVisibleInTree must load the levels above
        ' it. With the third argument False nothing is opened, so aperture stays empty.
        frm.EnsureVisibleInTree("Macchina", gMac, False, False)
        Assert.Equal(gMac, CType(tv.SelectedNode.Tag, BaseNode).GUID)
        Assert.Empty(aperture)

        ' The component is passed as a Macchina and must be found under its component-list group.
        frm.EnsureVisibleInTree("Macchina", gComp, False, False)
        Assert.Equal(gComp, CType(tv.SelectedNode.Tag, BaseNode).GUID)
        Assert.Equal("ListaComponenti", CType(tv.SelectedNode.Parent.Tag, BaseNode).GroupName)

        ' With the third argument True, the sheet found is also opened as a DOCFTAS request.
        frm.EnsureVisibleInTree("FascicoloTecnico", gAS2b, True, False)
        Assert.Equal(gAS2b, CType(tv.SelectedNode.Tag, BaseNode).GUID)
        Assert.Equal("DOCFTAS", aperture.Last.Object)
        frm.Close()
    End Sub

    <Fact>
    Public Sub FilterAndGroupingOptionsPersist()
        Seed()
        Dim frm As frmArchivio = NuovoArchivio(New List(Of OpenFormEventArgs))
        Dim settings As Configuration.ApplicationSettingsBase = MainWindow.Settings
        ' The filter flag is read before the click, and the click toggles it. boProgetti is read
        ' after its own click, so it holds the toggled value.
        Dim boFiltro As Boolean = CBool(settings("frmArchivioShowFilter"))

        CType(Ctl(frm, "mnuShowFilter"), ToolStripMenuItem).PerformClick()
        CType(Ctl(frm, "mnuGroupProgetti"), ToolStripMenuItem).PerformClick()
        Assert.Equal(Not boFiltro, CType(Ctl(frm, "comAzienda"), Control).Visible)
        Dim boProgetti As Boolean = CBool(settings("frmArchivioGroupProgetti"))
        ' Reload throws away the in-memory values and rereads the stored ones, so matching values
        ' here prove that the clicks saved them.
        settings.Reload()
        Assert.Equal(Not boFiltro, CBool(settings("frmArchivioShowFilter")))
        Assert.Equal(boProgetti, CBool(settings("frmArchivioGroupProgetti")))
        Assert.Equal(boFiltro, CBool(settings("frmArchivioGroupAziende")))
        frm.Close()

        ' a panel opened later shows the saved options
        frm = NuovoArchivio(New List(Of OpenFormEventArgs))
        ' A new panel must take its menu check states from the saved settings when it is created.
        Assert.Equal(Not boFiltro, CType(Ctl(frm, "mnuShowFilter"), ToolStripMenuItem).Checked)
        Assert.Equal(boFiltro, CType(Ctl(frm, "mnuGroupAziende"), ToolStripMenuItem).Checked)
        Assert.Equal(boProgetti, CType(Ctl(frm, "mnuGroupProgetti"), ToolStripMenuItem).Checked)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ACompanyShowsItsPlusAfterItsFirstProject()
        PanelTests.Seed()
        Dim gAz As Guid = Guid.NewGuid
        PanelTests.Riga("Azienda", "GUID, RagioneSociale", gAz, "!Gamma")
        Dim frm As New frmArchivio
        frm.Show()
        Dim tv As TreeViewAdv = CType(PanelTests.Ctl(frm, "tvStruttura"), TreeViewAdv)
        Dim az As TreeNodeAdv = tv.Root.Children.First(Function(c) CType(c.Tag, BaseNode).GUID = gAz)
        ' A company with no project has no expander; after a project is inserted and the tree
        ' reloaded, the same node must have one without being expanded.
        Assert.True(az.IsLeaf)
        PanelTests.Riga("Progetto", "GUID, GUIDP_Azienda, CI, flLinea", Guid.NewGuid, gAz, "P-300", False)
        frm.ReloadTree()
        Assert.False(az.IsLeaf)
        frm.Close()
    End Sub

    <Fact>
    Public Sub AMachineHomeBroughtForwardSelectsItsMachineInTheArchive()
        PanelTests.Seed()
        Using f As mdiMain = MainWindow.Open()
            Try
                f.GoHomeMacchina(PanelTests.gMac)
                f.GoHome()
                Dim tv As TreeViewAdv = CType(PanelTests.Ctl(MainWindow.Item(f, "panArchivio"), "tvStruttura"), TreeViewAdv)
                ' The selection is cleared, so the final assertion proves that bringing the home
                ' window forward reselects the machine.
                tv.SelectedNode = Nothing
                ' the machine's home brought forward from the Finestra menu
                Dim home As Form = f.MdiChildren.OfType(Of frmHomeMacchina).First
                ' The Window menu item whose text ends with the home window's title is clicked,
                ' which activates that MDI child.
                CType(MainWindow.Item(f, "mnuWindow"), ToolStripMenuItem).DropDownItems.OfType(Of ToolStripMenuItem).Last(Function(v) v.Text.EndsWith(home.Text)).PerformClick()
                Assert.Same(home, f.ActiveMdiChild)
                Assert.Equal(PanelTests.gMac, CType(tv.SelectedNode.Tag, BaseNode).GUID)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

End Class
