Imports Aga.Controls.Tree
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.UI.Tree
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' Issue 16, items 1-5: the management lists (frmMan) opened from the main window and its archive panel,
''' their Nuovo/Proprietà, and the new sections of a technical file.
''' </summary>
Public Class Issue16ListsTests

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
                MainWindow.Invoke(man, "priSeleziona", g)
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
    ''' A machine made by Nuovo ▸ Macchina with no Tipo is listed on the start page's recent machines (Classic generator).
    ''' </summary>
    <Fact>
    Public Sub MachineMadeWithoutATipoIsAmongTheRecentMachines()
        Dim sIE As String = HomeTests.VersioneIE(Nothing)
        Using f As mdiMain = MainWindow.Open()
            Try
                Using Compila("CI", Sub(c) c.Text = "Macchina 16-7", True)
                    MainWindow.Click(f, "mnuNewMacchina")
                End Using
                Dim g As absHomeGenerator = HomeTests.Generatore(f.MdiChildren.OfType(Of frmHome)().Single)
                Assert.True(g.Navigate(HomeTests.Link(g.TempFile, "Macchine recenti")))
                Assert.Matches("(?s)Macchina 16-7</td>.*>Home</a>", IO.File.ReadAllText(g.TempFile))
            Finally
                f.Close()
                HomeTests.VersioneIE(sIE)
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
    ''' The company list, given again, shows a company made by File ▸ New ▸ Azienda; one made by its own Nuovo
    ''' shows in the archive tree.
    ''' </summary>
    <Fact>
    Public Sub CompanyListReloadsWhenGivenAgainAndItsNuovoReloadsTheTree()
        Using f As mdiMain = MainWindow.Open()
            Try
                MainWindow.Click(f, "mnuFileManage")
                Dim man As frmMan = Lista(f, String.Empty)
                Using Compila("RagioneSociale", Sub(c) c.Text = "Az 16-5a", True)
                    MainWindow.Click(f, "mnuNewAzienda")
                End Using
                MainWindow.Click(f, "mnuFileManage")
                Assert.Contains("Az 16-5a", Colonna(man, "RagioneSociale"))

                Using Compila("RagioneSociale", Sub(c) c.Text = "Az 16-5b", True)
                    MainWindow.Click(man, "tbrNew")
                End Using
                Dim tv As TreeViewAdv = CType(MainWindow.Item(MainWindow.Item(f, "panArchivio"), "tvStruttura"), TreeViewAdv)
                Assert.Contains("Az 16-5b", tv.Root.Children.Select(Function(n) CType(n.Tag, BaseNode).Text))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

End Class
