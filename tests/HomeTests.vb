Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Jallavik.Framework.App
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' The home pages: start page, machine home (with its reports) and search, checked through the HTML
''' files the generators write and the links the browser would follow.
''' </summary>
Public Class HomeTests

    Friend Shared Function Macchina(ByVal sCI As String, ByVal sStato As String) As Guid
        Dim g As Guid = Guid.NewGuid
        Sql("INSERT INTO Macchina (GUID, CI, Tipo, Stato) VALUES (@p0, @p1, 'M1', @p2)", g, sCI, sStato)
        Sql("INSERT INTO Statistiche (GUID, Tabella, dtCreazione, dtModifica) VALUES (@p0, 'Macchina', @p1, @p1)", g, Now)
        Return g
    End Function

    Friend Shared Function Norma(ByVal sCI As String, ByVal sDS As String) As Guid
        Dim g As Guid = Guid.NewGuid
        Sql("INSERT INTO Norma (GUID, CI, DS, Tipo) VALUES (@p0, @p1, @p2, 'ARM')", g, sCI, sDS)
        Return g
    End Function

    ' the generator behind a home form (the browser's scripting object)
    Friend Shared Function Generatore(ByVal f As Form) As absHomeGenerator
        Dim t As Type = f.GetType
        While t.GetProperty("htmGen", BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        End While
        Return CType(t.GetProperty("htmGen", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f, Nothing), absHomeGenerator)
    End Function

    ' the address of the first link of the page whose text is sTesto
    Friend Shared Function Link(ByVal sFile As String, ByVal sTesto As String) As Uri
        Dim m As Match = Regex.Match(File.ReadAllText(sFile), "<a href=""([^""]*)""[^>]*>" & Regex.Escape(sTesto) & "</a>")
        Assert.True(m.Success, sTesto & " not in " & sFile)
        Return New Uri(System.Net.WebUtility.HtmlDecode(m.Groups(1).Value))
    End Function

    ' the browser engine version the forms read (none under Mono: the Classic generator); "9.0" makes
    ' them use the modern generator. It returns the machine's version, which the test puts back.
    Friend Shared Function VersioneIE(ByVal sVersione As String) As String
        Const KEY As String = "Software\Microsoft\Internet Explorer"
        Dim boVuota As Boolean
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KEY)
            VersioneIE = CStr(k.GetValue("Version"))
            If sVersione Is Nothing Then k.DeleteValue("Version", False) Else k.SetValue("Version", sVersione)
            boVuota = k.ValueCount + k.SubKeyCount = 0
        End Using
        If boVuota Then Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(KEY)
    End Function

    ' pumps the window messages until bFatto or 20 seconds
    Friend Shared Sub Attendi(ByVal bFatto As Func(Of Boolean))
        Dim t As Date = Now.AddSeconds(20)
        While Not bFatto() AndAlso Now < t
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(bFatto())
    End Sub

    ''' <summary>
    ''' The start page (Classic generator under Mono, modern one with IE 6+): its menu links rebuild it
    ''' with the recent machines, the unfinished ones and the standards.
    ''' </summary>
    <Theory>
    <InlineData(Nothing)>
    <InlineData("9.0")>
    Public Sub StartPageListsRecentAndUnfinishedMachinesAndStandards(ByVal sIE As String)
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Macchina("Finita " & sId, "TER")
        Macchina("Aperta " & sId, "LAV")
        Norma("EN " & sId, "Norma " & sId)
        Dim sIEMacchina As String = VersioneIE(sIE)
        Try
            Using f As New frmHome
                f.Show()
                Dim g As absHomeGenerator = Generatore(f)
                Assert.IsType(If(sIE Is Nothing, GetType(clHomeGeneratorClassic), GetType(clHomeGenerator)), g)
                Dim iPagina As Integer = -1
                AddHandler g.eRefresh, Sub(i) iPagina = i
                Assert.Contains("Pagina iniziale", File.ReadAllText(g.TempFile))

                Assert.True(g.Navigate(Link(g.TempFile, "Macchine recenti")))
                Assert.Equal(1, iPagina)
                Dim s As String = File.ReadAllText(g.TempFile)
                Assert.Contains("Finita " & sId, s)
                Assert.Contains("Aperta " & sId, s)

                Assert.True(g.Navigate(Link(g.TempFile, "Macchine da terminare")))
                s = File.ReadAllText(g.TempFile)
                Assert.Equal(2, iPagina)
                Assert.Contains("Aperta " & sId, s)
                Assert.DoesNotContain("Finita " & sId, s)

                Assert.True(g.Navigate(Link(g.TempFile, "Normativa")))
                Assert.Contains("EN " & sId, File.ReadAllText(g.TempFile))
            End Using
        Finally
            VersioneIE(sIEMacchina)
        End Try
    End Sub

    ' a machine with its technical file: root, a chapter with a custom section, a hidden section
    Friend Shared Function MacchinaConFascicolo(ByVal sId As String) As Guid
        Dim g As Guid = Macchina("Pressa " & sId, "LAV")
        Dim sql As String = "INSERT INTO FascicoloTecnico (GUID, GUIDP_Macchina, Tipo, CI, Titolo, Stato, NodoSX, NodoDX) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)"
        MainWindow.Sql(sql, Guid.NewGuid, g, "FT2", "0", "Fascicolo " & sId, DBNull.Value, 1, 8)
        MainWindow.Sql(sql, Guid.NewGuid, g, "S10", "1", "Descrizione " & sId, DBNull.Value, 2, 5)
        MainWindow.Sql(sql, Guid.NewGuid, g, DBNull.Value, "1.1", "Schemi " & sId, DBNull.Value, 3, 4)
        MainWindow.Sql(sql, Guid.NewGuid, g, "S20", "2", "Nascosta " & sId, "HID", 6, 7)
        Return g
    End Function

    Private Class frmHomeMacchinaProva
        Inherits frmHomeMacchina
        Public Function Prepara(ByVal sReport As String) As Boolean
            Return OnPrepareDataForReport(sReport)
        End Function
        Public ReadOnly Property Report() As Framework.UI.Reports.absReportMan
            Get
                Return rptManager
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A machine's home: its data, its standards (chosen with frmToolNorme and saved; a choice the
    ''' database cannot take is reported), its technical file index without the hidden sections.
    ''' </summary>
    <Fact>
    Public Sub MachineHomeShowsDataStandardsAndTechnicalFile()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim gM As Guid = MacchinaConFascicolo(sId)
        Norma("EN " & sId, "Norma " & sId)
        Dim sIEMacchina As String = VersioneIE("9.0")
        Try
            Using f As New frmHomeMacchina
                f.GUID = gM
                f.Show()
                Dim g As absHomeGenerator = Generatore(f)
                Assert.Contains("Pressa " & sId, File.ReadAllText(g.TempFile))

                Assert.True(g.Navigate(Link(g.TempFile, "Norme applicate")))
                Dim t As New Timer With {.Interval = 50}
                AddHandler t.Tick,
                    Sub()
                        For Each fo As Form In Application.OpenForms
                            If TypeOf fo Is Core.frmToolNorme Then
                                t.Stop()
                                Dim lis As CheckedListBox = fo.Controls.OfType(Of CheckedListBox).First
                                For i As Integer = 0 To lis.Items.Count - 1
                                    If lis.GetItemText(lis.Items(i)).StartsWith("EN " & sId) Then lis.SetItemChecked(i, Not lis.GetItemChecked(i))
                                Next
                                CType(fo.AcceptButton, Button).PerformClick()
                                Exit For
                            End If
                        Next
                    End Sub
                t.Start()
                Assert.True(g.Navigate(Link(g.TempFile, "Seleziona norme...")))
                Assert.Contains("EN " & sId, File.ReadAllText(g.TempFile))
                Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Tests"), cmd As New SqlCommand("SELECT COUNT(*) FROM relMacchinaNorma WHERE GUIDP_Macchina = @p0", cn)
                    cmd.Parameters.AddWithValue("@p0", gM)
                    cn.Open()
                    Assert.Equal(1, CInt(cmd.ExecuteScalar))
                End Using

                ' the standard taken off while the database drops every connection: the failure is reported
                Dim iPorta As Integer = BaseApp.Current.ConnectionMan.Port
                Dim srv As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                srv.Start()
                Call New Threading.Thread(
                    Sub()
                        Try
                            Do
                                srv.AcceptTcpClient.Close()
                            Loop
                        Catch ex As Exception
                        End Try
                    End Sub) With {.IsBackground = True}.Start()
                BaseApp.Current.ConnectionMan.Port = CType(srv.LocalEndpoint, Net.IPEndPoint).Port
                Try
                    t.Start()
                    Assert.True(g.Navigate(Link(g.TempFile, "Seleziona norme...")))
                Finally
                    BaseApp.Current.ConnectionMan.Port = iPorta
                    srv.Stop()
                End Try
                Assert.Equal(1, BaseApp.Current.EventMan.LastID)

                Assert.True(g.Navigate(Link(g.TempFile, "Fascicolo tecnico")))
                Dim s As String = File.ReadAllText(g.TempFile)
                Assert.Contains("Descrizione " & sId, s)
                Assert.Contains("Schemi " & sId, s)
                Assert.DoesNotContain("Nascosta " & sId, s)
            End Using
        Finally
            VersioneIE(sIEMacchina)
        End Try
    End Sub

    ''' <summary>
    ''' The technical-file reports as the machine home prepares them: the selection formula keeps the
    ''' visible sections (only the chapters for ".cap"), the English variant translates through
    ''' LocalReportX.
    ''' </summary>
    <Fact>
    Public Sub TechnicalFileReportKeepsSelectedRowsAndTranslates()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim gM As Guid = MacchinaConFascicolo(sId)
        Dim dtX As DataTable = BaseApp.Current.LocaleDataSet.Tables("LocalReportX")
        Dim rX As DataRow = dtX.Rows.Add("FT." & sId, "Descrizione " & sId, "Description " & sId)
        Try
            Using f As New frmHomeMacchinaProva
                f.GUID = gM
                f.Show()
                f.GoToPage(absHomeGenerator.enHomeMacchina.FascicoloTecnico)
                Dim r As Framework.UI.Reports.absReportMan = f.Report

                Assert.True(f.Prepara("docFTI01.en"))
                r.NomeClasse = "docFTI01.en"
                r.DataSetSource = Generatore(f).DataSource
                Dim s As String = String.Join("|", r.Righe.Select(Function(c) String.Join(";", c)))
                Assert.Contains("Description " & sId, s)
                Assert.DoesNotContain("Descrizione " & sId, s)
                Assert.Contains("Schemi " & sId, s)
                Assert.DoesNotContain("Nascosta " & sId, s)

                Assert.True(f.Prepara("docFTI01.cap"))
                r.NomeClasse = "docFTI01.cap"
                s = String.Join("|", r.Righe.Select(Function(c) String.Join(";", c)))
                Assert.Contains("Descrizione " & sId, s)
                Assert.DoesNotContain("Schemi " & sId, s)
                Assert.DoesNotContain("Fascicolo " & sId, s)
            End Using
        Finally
            dtX.Rows.Remove(rX)
        End Try
    End Sub

    ' the search engine of a search form
    Friend Shared Function Motore(ByVal f As frmHomeSearch) As Framework.Data.absSearchEngine
        Return CType(GetType(frmHomeSearch).GetProperty("cEngine", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f, Nothing), Framework.Data.absSearchEngine)
    End Function

    ''' <summary>
    ''' A search for a word in a machine and in a standard yields both; the per-table choice limits
    ''' it; once finished, the start link asks and searches again.
    ''' </summary>
    <Fact>
    Public Sub SearchFindsTheWordInTwoTablesAndRestarts()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Macchina("Pressa " & sId, "LAV")
        Norma("EN 1", "Norma " & sId)
        Dim sIEMacchina As String = VersioneIE("9.0")
        Try
            Using f As New frmHomeSearch
                f.SearchedText = sId
                f.Show()
                Dim g As absHomeGenerator = Generatore(f)
                Dim c As Framework.Data.absSearchEngine = Motore(f)
                Attendi(Function() c.ResultsTable.Rows.Count = 2 AndAlso g("mainmenu").Contains("http://ctrl.cem/start"))
                Dim s As String = g("results")
                Assert.Contains("Macchine: Pressa " & sId, s)
                Assert.Contains("Norme: EN 1", s)

                BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Yes
                Try
                    Assert.True(g.Navigate(New Uri("http://ctrl.cem/start")))
                Finally
                    BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Ok
                End Try
                Attendi(Function() CType(g, clHomeGenerator).ListSearchPages.Count = 1 AndAlso c.ResultsTable.Rows.Count = 2 AndAlso Not c.Running)
                Assert.Equal(2, Regex.Matches(g("results"), "id=""resultitem""").Count)
                f.Close()
            End Using
            Using f As New frmHomeSearch
                f.SearchedText = sId
                f.CriteriaTables.Add("Norma")
                f.Show()
                Dim c As Framework.Data.absSearchEngine = Motore(f)
                Attendi(Function() c.ResultsTable.Rows.Count = 1 AndAlso Not c.Running)
                Assert.DoesNotContain("Pressa", Generatore(f)("results"))
                f.Close()
            End Using
        Finally
            VersioneIE(sIEMacchina)
        End Try
    End Sub

    ' a search engine that starts searching only once let go
    Private Class MotoreInAttesa
        Inherits Framework.Data.Sql.clSQLSearchEngine
        Public ReadOnly Via As New Threading.ManualResetEvent(False)
        Public Overrides Sub Search()
            Via.WaitOne()
            MyBase.Search()
        End Sub
    End Class

    ''' <summary>
    ''' With the page redrawn by the timer (SearchTimerRefresh), a search whose thread starts after the
    ''' first redraw shows its results, and so does the search started again.
    ''' </summary>
    <Fact>
    Public Sub SearchRedrawnByTheTimerShowsTheResultsAlsoAfterARestart()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Macchina("Pressa " & sId, "LAV")
        Dim sIEMacchina As String = VersioneIE("9.0")
        Dim oTimer As Object = MainWindow.Settings("SearchTimerRefresh")
        MainWindow.Settings("SearchTimerRefresh") = True
        Try
            Using f As New frmHomeSearch
                Dim c As New MotoreInAttesa
                GetType(frmHomeSearch).GetProperty("cEngine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, c, Nothing)
                f.SearchedText = sId
                f.Show()
                Dim wb As Control = CType(MainWindow.Item(f, "webHome"), Control)
                Dim tim As Timer = CType(MainWindow.Item(f, "timRefresh"), Timer)
                ' the page redrawn before the search thread gets going
                Dim dtVia As Date = Now.AddMilliseconds(300)
                Attendi(Function() Now > dtVia)
                c.Via.Set()
                ' the search over, its page drawn for the last time
                Attendi(Function() Righe(wb).Any(Function(s) s.Contains("Pressa " & sId)) AndAlso Not tim.Enabled)

                Macchina("Piegatrice " & sId, "LAV")
                BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Yes
                Try
                    Assert.True(Generatore(f).Navigate(New Uri("http://ctrl.cem/start")))
                Finally
                    BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Ok
                End Try
                Attendi(Function() Righe(wb).Any(Function(s) s.Contains("Piegatrice " & sId)))
                f.Close()
            End Using
        Finally
            MainWindow.Settings("SearchTimerRefresh") = oTimer
            VersioneIE(sIEMacchina)
        End Try
    End Sub

    ' a generator showing the results of a search run on this thread
    Private Shared Function Ricerca(ByVal sTesto As String) As clHomeGenerator
        Dim c As New Framework.Data.Sql.clSQLSearchEngine
        c.ConnectionString = BaseApp.Current.ConnectionMan.MyConnection("Tests").ConnectionString
        c.SearchedText = sTesto
        Dim g As New clHomeGenerator
        Assert.True(g.Init(c))
        c.Search()
        Return g
    End Function

    ''' <summary>
    ''' Results come in pages of 20 with a pager that shows any page.
    ''' </summary>
    <Fact>
    Public Sub SearchResultsComeInPagesOf20()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        For i As Integer = 1 To 45
            Norma("EN " & i, "Norma " & sId)
        Next
        Dim g As clHomeGenerator = Ricerca(sId)
        Assert.Equal(3, g.ListSearchPages.Count)
        Assert.Equal(20, Regex.Matches(g.NodesHTML("results"), "id=""resultitem""").Count)
        Assert.Contains("window.external.SearchPageIndex = 2", g.NodesHTML("pages"))
        g.SearchPageIndex = 2
        Dim s As String = g.NodesHTML("results")
        Assert.Equal(5, Regex.Matches(s, "id=""resultitem""").Count)
        Assert.Contains("<h3>41) ", s)
        Assert.Contains("window.external.SearchPageIndex = 0", g.NodesHTML("pages"))
    End Sub

    ''' <summary>
    ''' The "Apri" link of each result opens the right form: a machine's home, the standards'
    ''' management on the standard, the machine's technical file on the section.
    ''' </summary>
    <Fact>
    Public Sub SearchResultLinksOpenTheRightForms()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim gM As Guid = Macchina("Pressa " & sId, "LAV")
        Dim gN As Guid = Norma("EN " & sId, "")
        Dim gF As Guid = Guid.NewGuid
        Sql("INSERT INTO FascicoloTecnico (GUID, GUIDP_Macchina, CI, Titolo) VALUES (@p0, @p1, '1', @p2)", gF, gM, "Sezione " & sId)
        Dim g As clHomeGenerator = Ricerca(sId)
        Dim sHome As String = Nothing
        Dim lisForm As New List(Of OpenFormEventArgs)
        AddHandler g.eOpenHome, Sub(sGUID) sHome = sGUID
        AddHandler g.eOpenForm, Sub(o, e) lisForm.Add(e)
        For Each m As Match In Regex.Matches(g.NodesHTML("results"), "<a href=""([^""]*)"">Apri</a>")
            Assert.True(g.Navigate(New Uri(System.Net.WebUtility.HtmlDecode(m.Groups(1).Value))))
        Next
        Assert.Equal(gM.ToString, sHome)
        Dim eN As OpenFormEventArgs = lisForm.Single(Function(e) TypeOf e Is OpenManFormEventArgs)
        Assert.Equal("Norma", eN.Object)
        Assert.Equal(gN, CType(eN.Parameters("GUIDSEL"), Guid))
        Dim eF As OpenFormEventArgs = lisForm.Single(Function(e) TypeOf e Is OpenDocFormEventArgs)
        Assert.Equal("FascicoloTecnico", eF.Object)
        Assert.Equal(gM, eF.GUID)
        Assert.Equal(gF, CType(eF.Parameters("GUIDSEL"), Guid))
    End Sub

    ''' <summary>
    ''' Tools > Event log: the chosen EventLog report is previewed with the events of fraEventLog, newest first.
    ''' </summary>
    <Fact>
    Public Sub EventLogReportShowsTheLoggedEvents()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        BaseApp.Current.EventMan.Generate(99999, sId & "a")
        Threading.Thread.Sleep(20)
        BaseApp.Current.EventMan.Generate(99999, sId & "b")
        Using f As New mdiMain
            Dim boAnteprima As Boolean = False
            Using t As New Timer With {.Interval = 50}
                AddHandler t.Tick,
                    Sub()
                        For Each fo As Form In Application.OpenForms.OfType(Of Form).ToArray
                            If fo.Controls.OfType(Of ListBox).Any Then
                                CType(fo.AcceptButton, Button).PerformClick()
                            ElseIf fo.Controls.OfType(Of FlowLayoutPanel).Any Then
                                boAnteprima = fo.Controls.OfType(Of FlowLayoutPanel).Single.Controls.Count > 0
                                fo.Close()
                            End If
                        Next
                    End Sub
                t.Start()
                GetType(mdiMain).GetMethod("mnuToolEvents_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {Nothing, EventArgs.Empty})
            End Using
            Assert.True(boAnteprima)
            Dim r As Framework.UI.Reports.absReportMan = CType(GetType(mdiMain).GetField("rptManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Framework.UI.Reports.absReportMan)
            ' newest first
            Dim riga = Function(sDS As String) r.Righe.FindIndex(Function(c) c.Any(Function(s) s.Contains(sDS)))
            Assert.InRange(riga(sId & "b"), 0, riga(sId & "a") - 1)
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
    ''' Print from a machine's home with no printer installed: the report manager reports the failure
    ''' (message 1) and the program goes on.
    ''' </summary>
    <Fact>
    Public Sub PrintWithNoPrinterIsReported()
        PanelTests.Seed()
        Using f As mdiMain = MainWindow.Open()
            f.GoHomeMacchina(PanelTests.gMac)
            Dim home As frmHomeMacchina = f.MdiChildren.OfType(Of frmHomeMacchina).Single
            MainWindow.Answering(Sub(frm) frm.DialogResult = DialogResult.OK, Sub() MainWindow.Click(home, "tbrPrint"))
            Assert.Equal(1, BaseApp.Current.EventMan.LastID)
            Assert.False(home.IsDisposed)
            f.Close()
        End Using
    End Sub

    ' the lines the browser shows
    Private Shared Function Righe(ByVal wb As Control) As String()
        Return wb.Controls(0).Controls.OfType(Of LinkLabel).Select(Function(r) r.Text).ToArray
    End Function

    ' clicks the link sLink of the shown line that holds sRiga
    Private Shared Sub Clicca(ByVal wb As Control, ByVal sLink As String, Optional ByVal sRiga As String = Nothing)
        Dim r As LinkLabel = wb.Controls(0).Controls.OfType(Of LinkLabel).First(Function(c) c.Text.Contains(If(sRiga, sLink)))
        Dim l As LinkLabel.Link = r.Links.Cast(Of LinkLabel.Link).First(Function(k) r.Text.Substring(k.Start, k.Length).Trim = sLink)
        MainWindow.Invoke(r, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(l))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The Home page's Normativa link shows the generator's page of the standards.
    ''' </summary>
    <Fact>
    Public Sub HomePageLinkShowsTheStandardsPage()
        Using f As mdiMain = MainWindow.Open()
            Try
                Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
                HomeTests.Norma("EN " & sId, "Norma " & sId)
                Dim wb As Control = MainWindow.Item(f.MdiChildren.OfType(Of frmHome).Single, "webHome")
                Clicca(wb, "Normativa")
                Assert.Contains(Righe(wb), Function(s) s.StartsWith("EN " & sId) AndAlso s.EndsWith("Apri"))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The Home link of a recent machine that has no technical file yet opens its home.
    ''' </summary>
    <Fact>
    Public Sub HomeLinkOfAMachineWithoutTechnicalFileOpensItsHome()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim gA As Guid = Guid.NewGuid, gP As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO Azienda (GUID, RagioneSociale) VALUES (@p0, @p1)", gA, "Az " & sId)
        MainWindow.Sql("INSERT INTO Progetto (GUID, GUIDP_Azienda, CI, flLinea) VALUES (@p0, @p1, @p2, 0)", gP, gA, "P " & sId)
        MainWindow.Sql("INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Azienda'), (@p1, 'Progetto')", gA, gP)
        Dim gM As Guid = HomeTests.Macchina("Pressa " & sId, "LAV")
        MainWindow.Sql("UPDATE Macchina SET GUIDP_Progetto = @p0 WHERE GUID = @p1", gP, gM)
        Using f As mdiMain = MainWindow.Open()
            Try
                Dim wb As Control = MainWindow.Item(f.MdiChildren.OfType(Of frmHome).Single, "webHome")
                Clicca(wb, "Macchine recenti")
                Clicca(wb, "Home", "Pressa " & sId)
                HomeTests.Attendi(Function() f.MdiChildren.OfType(Of frmHomeMacchina).Any(Function(m) m.GUID = gM))
                Dim h As frmHomeMacchina = f.MdiChildren.OfType(Of frmHomeMacchina).Single(Function(m) m.GUID = gM)
                Assert.Contains(Righe(MainWindow.Item(h, "webHome")), Function(s) s.Contains("Pressa " & sId))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' runs azione with a feed of two news served on a free loopback port, the proxy of the settings: the
    ' first request is refused (503), the feed is sent once azione opens the gate it is given
    Private Shared Sub ConNotizie(ByVal azione As Action(Of Threading.ManualResetEvent))
        Dim srv As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0), mreInvio As New Threading.ManualResetEvent(False), iRichieste As Integer = 0
        srv.Start()
        Call New Threading.Thread(
            Sub()
                Try
                    Do
                        Using c As Net.Sockets.TcpClient = srv.AcceptTcpClient, r As New StreamReader(c.GetStream), w As New StreamWriter(c.GetStream)
                            While r.ReadLine <> String.Empty
                            End While
                            iRichieste += 1
                            If iRichieste = 1 Then
                                w.Write("HTTP/1.0 503 Service Unavailable" & vbCrLf & vbCrLf)
                            Else
                                mreInvio.WaitOne()
                                w.Write("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/xml" & vbCrLf & vbCrLf & "<rss><channel>" &
                                        "<item><title>Prima notizia</title><link>http://news.example/1</link><description>Uno</description></item>" &
                                        "<item><title>Seconda notizia</title><link>http://news.example/2</link><description>Testo &lt;b&gt;due&lt;/b&gt;</description></item></channel></rss>")
                            End If
                        End Using
                    Loop
                Catch ex As Exception
                End Try
            End Sub) With {.IsBackground = True}.Start()
        With FrameworkSettings.Default
            Dim sIndirizzo As String = .ProxyAddress, iPorta As Integer = .ProxyPort
            .ProxyAddress = "localhost"
            .ProxyPort = CType(srv.LocalEndpoint, Net.IPEndPoint).Port
            Try
                azione(mreInvio)
            Finally
                .ProxyAddress = sIndirizzo
                .ProxyPort = iPorta
                mreInvio.Set()
                srv.Stop()
            End Try
        End With
    End Sub

    ' waits for the news thread of generator g to end, then lets the window run what it left
    Private Shared Sub FineNotizie(ByVal g As absHomeGenerator)
        CType(g.GetType.GetField("thrBackgroundNews", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(g), Threading.Thread).Join()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The news (modern generator) are read from the feed through the proxy of the program's settings;
    ''' a failed read shows its error and the next visit reads again; read while another page is shown,
    ''' they leave that page; a description's markup is put into the page as text.
    ''' </summary>
    <Fact>
    Public Sub NewsAreReadThroughTheProxySettings()
        TestApp.Start()
        ConNotizie(Sub(mreInvio)
                       Dim sIE As String = VersioneIE("9.0")
                       Try
                           Using f As New frmHome
                               f.Show()
                               Dim g As absHomeGenerator = Generatore(f)
                               Dim uNews As Uri = Link(g.TempFile, "News")
                               Assert.True(g.Navigate(uNews))
                               Attendi(Function() File.ReadAllText(g.TempFile).Contains("Errore di collegamento"))
                               Assert.True(g.Navigate(uNews))
                               Assert.True(g.Navigate(Link(g.TempFile, "Normativa")))
                               mreInvio.Set()
                               FineNotizie(g)
                               Assert.DoesNotContain("Seconda notizia", File.ReadAllText(g.TempFile))
                               Assert.True(g.Navigate(uNews))
                               Attendi(Function() File.ReadAllText(g.TempFile).Contains("Seconda notizia"))
                               Assert.Contains("Testo &lt;b&gt;due&lt;/b&gt;", File.ReadAllText(g.TempFile))
                           End Using
                       Finally
                           VersioneIE(sIE)
                       End Try
                   End Sub)
    End Sub

    ''' <summary>
    ''' Home > News: a failed read shows its error, its lines made on the page's thread, and the next
    ''' visit reads again; read while Normativa is shown, the news leave it shown; once read, they show
    ''' on the Home page, a description's <b> as written.
    ''' </summary>
    <Fact>
    Public Sub NewsShowOnTheHomePage()
        ConNotizie(Sub(mreInvio)
                       Using f As mdiMain = MainWindow.Open()
                           Try
                               Dim h As frmHome = f.MdiChildren.OfType(Of frmHome).Single
                               Dim wb As Control = MainWindow.Item(h, "webHome")
                               Clicca(wb, "News")
                               Attendi(Function() Righe(wb).Contains("Errore di collegamento"))
                               Assert.All(wb.Controls(0).Controls.Cast(Of Control), Sub(r) Assert.False(r.InvokeRequired))
                               Clicca(wb, "News")
                               Clicca(wb, "Normativa")
                               mreInvio.Set()
                               FineNotizie(Generatore(h))
                               Assert.DoesNotContain("Seconda notizia", Righe(wb))
                               Clicca(wb, "News")
                               Attendi(Function() Righe(wb).Contains("Seconda notizia"))
                               Assert.Contains("Testo <b>due</b>", Righe(wb))
                           Finally
                               f.Close()
                           End Try
                       End Using
                   End Sub)
    End Sub

    ''' <summary>
    ''' Home > Link esterni: a link whose text ends in a line break is clickable, and its address is
    ''' handed to the desktop (xdg-open) as other outside links.
    ''' </summary>
    <Fact>
    Public Sub OutsideLinksAreClickableAndHandedOn()
        Dim sCartella As String = Registratore("xdg-open")
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sCartella & ":" & sPath)
        Try
            Using f As mdiMain = MainWindow.Open()
                Try
                    Dim wb As Control = MainWindow.Item(f.MdiChildren.OfType(Of frmHome).Single, "webHome")
                    Clicca(wb, "Link esterni")
                    Clicca(wb, "www.portale-sicurezza.example")
                    Assert.Equal("http://www.portale-sicurezza.example/", Consegnato(sCartella))
                Finally
                    f.Close()
                End Try
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
            Directory.Delete(sCartella, True)
        End Try
    End Sub

End Class
