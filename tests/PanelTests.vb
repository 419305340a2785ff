Imports System.Data.SqlClient
Imports System.Reflection
Imports Aga.Controls.Tree
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine.Core.UI.Tree
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' The docked panels against the stand-in database: an archive (two companies, a project with a
''' line, its component and a machine with technical-file nodes), standards and check lists.
''' </summary>
Public Class PanelTests

    Friend Shared ReadOnly gAz1 As Guid = Guid.NewGuid, gAz2 As Guid = Guid.NewGuid, gPr As Guid = Guid.NewGuid
    Friend Shared ReadOnly gLinea As Guid = Guid.NewGuid, gComp As Guid = Guid.NewGuid, gMac As Guid = Guid.NewGuid
    Friend Shared ReadOnly gS10 As Guid = Guid.NewGuid, gAS2a As Guid = Guid.NewGuid, gAS2b As Guid = Guid.NewGuid
    Friend Shared ReadOnly gS20 As Guid = Guid.NewGuid, gFTComp As Guid = Guid.NewGuid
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
        TestApp.Start()
        If boSeed Then Return
        boSeed = True
        Riga("Azienda", "GUID, RagioneSociale", gAz1, "!Panels Alfa")
        Riga("Azienda", "GUID, RagioneSociale", gAz2, "!Panels Beta")
        Riga("Progetto", "GUID, GUIDP_Azienda, CI, flLinea", gPr, gAz1, "P-100", False)
        Riga("Macchina", "GUID, GUIDP_Progetto, CI, flLinea", gLinea, gPr, "A Linea", True)
        Riga("Macchina", "GUID, GUIDP_Progetto, GUIDP_Macchina, CI, flLinea", gComp, gPr, gLinea, "Componente", False)
        Riga("Macchina", "GUID, GUIDP_Progetto, CI, flLinea", gMac, gPr, "B Macchina", False)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gS20, gMac, "S20", "Dichiarazioni", 7, 8)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gS10, gMac, "S10", "Valutazioni", 1, 6)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gAS2b, gMac, "AS2", "Seconda", 4, 5)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gAS2a, gMac, "AS2", "Prima", 2, 3)
        Riga("FascicoloTecnico", "GUID, GUIDP_Macchina, Tipo, CI, NodoSX, NodoDX", gFTComp, gComp, "S10", "Valutazioni", 1, 2)
    End Sub

    Friend Shared Function Ctl(ByVal frm As Object, ByVal sNome As String) As Object
        Return frm.GetType().GetProperty(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(frm, Nothing)
    End Function

    Private Shared Function Nodo(ByVal n As TreeNodeAdv, ByVal g As Guid) As TreeNodeAdv
        Return n.Children.First(Function(c) CType(c.Tag, BaseNode).GUID = g)
    End Function

    Private Shared Function Testi(ByVal n As TreeNodeAdv) As String()
        Return n.Children.Select(Function(c) CType(c.Tag, BaseNode).Text).ToArray
    End Function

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
        Assert.Equal("!Panels Beta", CType(tv.Root.Children(az.Index + 1).Tag, BaseNode).Text)
        az.Expand()
        Dim pr As TreeNodeAdv = Nodo(az, gPr)
        pr.Expand()
        Assert.Equal({"A Linea", "B Macchina"}, Testi(pr))

        Dim linea As TreeNodeAdv = Nodo(pr, gLinea)
        linea.Expand()
        Dim lst As TreeNodeAdv = linea.Children(0)
        Assert.Equal("ListaComponenti", CType(lst.Tag, BaseNode).GroupName)
        lst.Expand()
        Assert.Equal({"Componente"}, Testi(lst))

        Dim mac As TreeNodeAdv = Nodo(pr, gMac)
        mac.Expand()
        Assert.Equal({"S10", "S20"}, mac.Children.Select(Function(c) CType(c.Tag, BaseNode).GroupName).ToArray)
        Dim s10 As TreeNodeAdv = mac.Children(0)
        s10.Expand()
        Assert.Equal({"Prima", "Seconda"}, Testi(s10))
        Assert.Equal(1, CType(s10.Children(0).Tag, NodeOrderedFT).Depth)
        frm.Close()
    End Sub

    <Fact>
    Public Sub GuestSeesTheCountOfHisProjectsAndEditsOnlyThem()
        Seed()
        Dim gGuest As Guid = Guid.NewGuid
        Esegui("INSERT INTO Utente (GUID, CI, Ruolo) VALUES (@p0, @p1, 1)", gGuest, "ospite" & gGuest.ToString("N"))
        Esegui("INSERT INTO UtenteAutorizzazione (GUID, GUIDP_Utente, ID, GUIDOggetto, Valore) VALUES (@p0, @p1, 1100, @p2, 255)", Guid.NewGuid, gGuest, gPr)
        Dim admin As clUtente = clUtente.CurrentUser
        Dim dt As New DataTable
        Using da As New SqlDataAdapter("SELECT * FROM Utente WHERE GUID = @GUID", BaseApp.Current.ConnectionMan.MyConnection("Tests"))
            da.SelectCommand.Parameters.AddWithValue("@GUID", gGuest)
            da.Fill(dt)
        End Using
        Dim guest As New clUtente(dt.Rows(0))
        Assert.True(guest.Login(""))
        clUtente.CurrentUser = guest
        Try
            Dim frm As frmArchivio = NuovoArchivio(New List(Of OpenFormEventArgs))
            Dim tv As TreeViewAdv = CType(Ctl(frm, "tvStruttura"), TreeViewAdv)
            Dim az1 As BaseNode = CType(Nodo(tv.Root, gAz1).Tag, BaseNode)
            Assert.Equal("1", az1.MoreData)
            Assert.Equal(BaseNode.UserAllowedOperationEnum.ReadOnly, az1.UserAllowedOperation)
            Assert.Equal("0", CType(Nodo(tv.Root, gAz2).Tag, BaseNode).MoreData)
            Nodo(tv.Root, gAz1).Expand()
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
        AddHandler frm.eOpenHome, Sub(s, p) home = s & "/" & p
        Dim tv As TreeViewAdv = CType(Ctl(frm, "tvStruttura"), TreeViewAdv)

        Dim az As TreeNodeAdv = Nodo(tv.Root, gAz1)
        tv.SelectedNode = az
        Dim man As OpenManFormEventArgs = CType(aperture.Last, OpenManFormEventArgs)
        Assert.Equal("Progetto", man.ObjectListed)
        Assert.Equal(gAz1, man.Parameters("GUIDP"))

        az.Expand()
        Dim pr As TreeNodeAdv = Nodo(az, gPr)
        pr.Expand()
        tv.SelectedNode = Nodo(pr, gMac)
        Assert.Equal(gMac.ToString & "/0", home)

        Nodo(pr, gMac).Expand()
        Dim s10 As TreeNodeAdv = Nodo(Nodo(pr, gMac), gS10)
        tv.SelectedNode = s10
        man = CType(aperture.Last, OpenManFormEventArgs)
        Assert.Equal("FascicoloTecnico", man.ObjectListed)
        Assert.Equal(gMac, man.Parameters("GUIDP"))
        Assert.Contains("AS1", man.Filter)

        s10.Expand()
        tv.SelectedNode = Nodo(s10, gAS2a)
        Assert.Equal("DOCFTAS", aperture.Last.Object)
        Assert.Equal(gAS2a, aperture.Last.GUID)

        ' New on a project creates a machine in it, and the tree is read again on OK
        tv.SelectedNode = pr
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
        frm.ReloadTree()
        Assert.Equal({"P-200"}, Testi(az))
        Esegui("DELETE FROM Progetto WHERE GUID = @p0", g)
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

        frm.EnsureVisibleInTree("Macchina", gMac, False, False)
        Assert.Equal(gMac, CType(tv.SelectedNode.Tag, BaseNode).GUID)
        Assert.Empty(aperture)

        frm.EnsureVisibleInTree("Macchina", gComp, False, False)
        Assert.Equal(gComp, CType(tv.SelectedNode.Tag, BaseNode).GUID)
        Assert.Equal("ListaComponenti", CType(tv.SelectedNode.Parent.Tag, BaseNode).GroupName)

        frm.EnsureVisibleInTree("FascicoloTecnico", gAS2b, True, False)
        Assert.Equal(gAS2b, CType(tv.SelectedNode.Tag, BaseNode).GUID)
        Assert.Equal("DOCFTAS", aperture.Last.Object)
        frm.Close()
    End Sub

    <Fact>
    Public Sub FilterAndGroupingOptionsPersist()
        Seed()
        Dim frm As frmArchivio = NuovoArchivio(New List(Of OpenFormEventArgs))
        Dim t As Type = GetType(frmArchivio).Assembly.GetType("Jallavik.Macchine.My.MySettings")
        Dim settings As Configuration.ApplicationSettingsBase = CType(t.GetProperty("Default").GetValue(Nothing, Nothing), Configuration.ApplicationSettingsBase)
        Dim boFiltro As Boolean = CBool(settings("frmArchivioShowFilter"))

        CType(Ctl(frm, "mnuShowFilter"), ToolStripMenuItem).PerformClick()
        CType(Ctl(frm, "mnuGroupProgetti"), ToolStripMenuItem).PerformClick()
        Assert.Equal(Not boFiltro, CType(Ctl(frm, "comAzienda"), Control).Visible)
        Dim boProgetti As Boolean = CBool(settings("frmArchivioGroupProgetti"))
        settings.Reload()
        Assert.Equal(Not boFiltro, CBool(settings("frmArchivioShowFilter")))
        Assert.Equal(boProgetti, CBool(settings("frmArchivioGroupProgetti")))
        frm.Close()
    End Sub

End Class
