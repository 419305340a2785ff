Imports Jallavik.Macchine

''' <summary>
''' The home pages as the main window shows them in the plain browser stand-in: their links clicked on
''' the shown page.
''' </summary>
Public Class Issue19Tests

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

End Class
