Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Jallavik.Framework.App
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Datasets

''' <summary>
''' Form1, the developer's test bench, shown and driven through its buttons; the message boxes its
''' handlers open are closed (and their texts kept) by a timer.
''' </summary>
Public Class Form1Tests

    Private mTesti As New List(Of String)

    Private Shared Function Campo(ByVal f As Form1, ByVal sNome As String) As Object
        Return GetType(Form1).GetProperty(sNome, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f, Nothing)
    End Function

    Private Shared Sub Premi(ByVal f As Form1, ByVal sNome As String)
        Dim o As Object = Campo(f, sNome)
        ' the page that holds the control is shown first, as a user would
        Dim c As Control = If(TypeOf o Is Control, DirectCast(o, Control), DirectCast(o, ToolStripItem).Owner)
        Do While c IsNot Nothing AndAlso TypeOf c Is ToolStripDropDown
            c = DirectCast(c, ToolStripDropDown).OwnerItem.Owner
        Loop
        Do While c IsNot Nothing
            If TypeOf c Is TabPage Then DirectCast(c.Parent, TabControl).SelectedTab = DirectCast(c, TabPage)
            c = c.Parent
        Loop
        Application.DoEvents()
        If TypeOf o Is Button Then DirectCast(o, Button).PerformClick() Else DirectCast(o, ToolStripItem).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closes every other modal window (message boxes, dialogs), keeping the texts it shows.
    ''' </summary>
    Private Sub Chiudi(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If frm.Modal Then
                ' a message box paints its text: it is read from the window's own fields
                mTesti.Add(frm.Text & "|" & String.Join("|", frm.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                                                        Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) fi.GetValue(frm))))
                frm.Close()
            End If
        Next
    End Sub

    <Fact>
    Public Sub AnotherParentProjectChosenIsSaved()
        TestApp.Start()
        Dim gA As Guid = Guid.NewGuid, gB As Guid = Guid.NewGuid, gMa As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO Progetto (GUID, CI) VALUES (@p0, 'P-A')", gA)
        MainWindow.Sql("INSERT INTO Progetto (GUID, CI) VALUES (@p0, 'P-B')", gB)
        MainWindow.Sql("INSERT INTO Macchina (GUID, GUIDP_Progetto, CI) VALUES (@p0, @p1, 'M-A')", gMa, gA)
        Using f As New Form1
            f.Show()
            Premi(f, "Button1")
            Dim grdMa As BrightIdeasSoftware.DataListView = CType(Campo(f, "grdMacchine"), BrightIdeasSoftware.DataListView)
            Dim grdPr As BrightIdeasSoftware.DataListView = CType(Campo(f, "grdProgettoPadre"), BrightIdeasSoftware.DataListView)
            Dim Indice = Function(grd As BrightIdeasSoftware.DataListView, g As Guid) grd.Items.Cast(Of ListViewItem).First(Function(i) CType(i.Tag, DataRowView)("GUID").Equals(g)).Index
            ' the machine chosen, its parent project shown checked; then the other project chosen and saved
            grdMa.SelectedIndex = Indice(grdMa, gMa)
            Premi(f, "Button10")
            Assert.Equal(Indice(grdPr, gA), grdPr.SelectedIndex)
            grdPr.SelectedIndex = Indice(grdPr, gB)
            ' no project chosen (a click beside the rows) leaves the parent as it is
            grdPr.SelectedIndex = -1
            Premi(f, "Button2")
        End Using
        Assert.Equal(gB.ToString, MainWindow.Scalar("SELECT GUIDP_Progetto FROM Macchina WHERE GUID = @p0", gMa).ToString)
        MainWindow.Sql("DELETE FROM Macchina WHERE GUID = @p0", gMa)
        MainWindow.Sql("DELETE FROM Progetto WHERE GUID IN (@p0, @p1)", gA, gB)
    End Sub

    <Fact>
    Public Sub Form1FillsUpdatesRaisesEncryptsExportsAndListsIcons()
        TestApp.Start()
        Dim sC As String = Path.Combine(Environment.CurrentDirectory, "C:")
        ' C:\ is, under Mono, the folder "C:" of the current folder
        If Directory.Exists(sC) Then Directory.Delete(sC, True)
        Directory.CreateDirectory(sC)
        ' the schema seeds the global GUID of 98/37/CE
        Dim gNorma As Guid = BaseApp.Current.GlobalGUID("98/37/CE"), gAz As Guid = Guid.NewGuid, gPr As Guid = Guid.NewGuid
        Sql("INSERT INTO Norma (GUID, CI, Tipo) VALUES (@p0, @p1, 'DIR')", gNorma, "98/37/CE")
        Sql("INSERT INTO Azienda (GUID, RagioneSociale) VALUES (@p0, @p1)", gAz, "Alfa")
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, AddressOf Chiudi
            tmr.Start()
            Using f As New Form1
                f.Show()
                Application.DoEvents()
                Dim ds As cemfuDataSet = CType(Campo(f, "dsCemFU"), cemfuDataSet)

                ' the tables: a project added in the grid's dataset is saved by Update and read back by Fill
                Premi(f, "Button1")
                Dim rPr As cemfuDataSet.ProgettoRow = ds.Progetto.NewProgettoRow
                rPr.GUID = gPr
                rPr.CI = "P-F1"
                ds.Progetto.AddProgettoRow(rPr)
                Premi(f, "Button2")
                ds.Clear()
                Premi(f, "Button1")
                Assert.Equal("P-F1", ds.Progetto.FindByGUID(gPr).CI)

                ' the companies filled, then reloaded with a name changed meanwhile; the ordered model with the archive icons
                Premi(f, "Button13")
                Assert.Equal("Alfa", ds.Azienda.FindByGUID(gAz).RagioneSociale)
                MainWindow.Sql("UPDATE Azienda SET RagioneSociale = 'Alfa Srl' WHERE GUID = @p0", gAz)
                Premi(f, "Button16")
                Assert.Equal("Alfa Srl", ds.Azienda.FindByGUID(gAz).RagioneSociale)
                Premi(f, "Button27")
                Assert.True(CType(Campo(f, "colStateIco"), Core.UI.Tree.NodeStateIconAdv).ImageList.Images.Count > 0)

                ' the messages: an error raised and logged, then shown without waiting and answered
                Premi(f, "Button4")
                Assert.Contains("fusione del nocciolo", BaseApp.Current.EventMan.LastText)
                Premi(f, "Button17")
                Assert.Contains(mTesti, Function(s) s.Contains("Per l'errore 1 e' stato premuto il tasto Ok"))
                ' and the message box of the framework with the buttons chosen (Yes, No)
                CType(Campo(f, "cheYesNo"), CheckBox).Checked = True
                CType(Campo(f, "txtPrompt"), TextBox).Text = "Prova del messaggio"
                Premi(f, "buMostra")
                Assert.Contains(mTesti, Function(s) s.Contains("Prova del messaggio"))
                Assert.Contains(mTesti, Function(s) s.Contains("E' stato premuto il tasto"))

                ' the text encrypted and decrypted back
                CType(Campo(f, "txtKey"), TextBox).Text = "chiave"
                CType(Campo(f, "txtTesto"), TextBox).Text = "Stringa di prova"
                Premi(f, "buConverti")
                Dim sCifrato As String = CType(Campo(f, "txtConvertiOut"), TextBox).Text
                Assert.NotEqual("Stringa di prova", sCifrato)
                Premi(f, "buDeconverti")
                Assert.Equal("Stringa di prova", CType(Campo(f, "txtDeconvertiOut"), TextBox).Text)

                ' the icon libraries listed in each size
                For Each s As String In {"X16ToolStripMenuItem", "X24ToolStripMenuItem", "X32ToolStripMenuItem", "X48ToolStripMenuItem"}
                    Premi(f, s)
                    Dim lis As ListView = CType(Campo(f, "lisIcone"), ListView)
                    Assert.Equal(lis.LargeImageList.Images.Count, lis.Items.Count)
                    Assert.True(lis.Items.Count > 0)
                Next

                ' the template technical-file rows in English written with their schema
                Dim gEN As Guid = Guid.NewGuid, gIT As Guid = Guid.NewGuid
                Sql("INSERT INTO FascicoloTecnico (GUID, CI, Localizzazione) VALUES (@p0, 'F1-EN', 'EN')", gEN)
                Sql("INSERT INTO FascicoloTecnico (GUID, CI, Localizzazione) VALUES (@p0, 'F1-IT', 'IT')", gIT)
                Premi(f, "Button28")
                Assert.Contains(mTesti, Function(s) s.Contains("Esportazione completata"))
                Dim sFT As String = File.ReadAllText(Path.Combine(sC, "FascicoloTecnico.en.xml"))
                Assert.True(sFT.Contains(gEN.ToString) AndAlso Not sFT.Contains(gIT.ToString))

                ' the statistics counted without a key (shown with the empty key) and with one
                Premi(f, "Button3")
                Dim nStat As Integer = CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Statistiche"))
                Assert.Contains(mTesti, Function(s) s.Split("|"c).Contains(Guid.Empty.ToString & " " & nStat))
                Assert.Contains(mTesti, Function(s) s.Split("|"c).Contains("50d4e23e-3b79-4c56-96ec-33473fef996b 0"))

                ' the check grid: the questions of the locale table in the columns of its layout, each with its check box
                Dim tbDomande As DataTable = BaseApp.Current.LocaleDataSet.Tables("MacchinaDomanda01")
                tbDomande.Rows.Add("D1", "La macchina ha la marcatura CE?")
                tbDomande.Rows.Add("D2", "Il manuale d'uso e' presente?")
                Premi(f, "Button12")
                Dim grd As Jallavik.Framework.UI.ucDataListView = CType(Campo(f, "grdCheck"), Jallavik.Framework.UI.ucDataListView)
                Assert.Equal({"Codice", "Domanda"}, grd.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
                Assert.Equal({"D1|La macchina ha la marcatura CE?", "D2|Il manuale d'uso e' presente?"},
                             grd.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(0).Text & "|" & i.SubItems(1).Text))
                Assert.True(grd.CheckBoxes)
                tbDomande.Clear()

                ' the grid of page 4 (an image, then two check boxes): the first check box checked, then unchecked
                ' by the mouse closes the second one to editing
                CType(Campo(f, "TabControl1"), TabControl).SelectedTab = CType(Campo(f, "TabPage4"), TabPage)
                Dim grd4 As DataGridView = CType(Campo(f, "DataGridView4"), DataGridView)
                For i As Integer = 1 To 2
                    Application.DoEvents()
                    Dim r As Rectangle = grd4.GetCellDisplayRectangle(1, 0, False)
                    For Each sEvento As String In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                        MainWindow.Invoke(grd4, sEvento, New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0))
                    Next
                Next
                Assert.True(grd4.Rows(0).Cells(2).ReadOnly)

                ' a new RTF grid on its page
                Premi(f, "Button6")
                Assert.IsType(Of Jallavik.Framework.UI.RTF.rtfDataGridView)(CType(Campo(f, "TabPage5"), TabPage).Controls.Cast(Of Control).Last)

                ' the pig walking on the screen
                Premi(f, "Button30")
                Dim fa As Form = Application.OpenForms.OfType(Of Jallavik.Framework.UI.frmAnimatedForm).Single
                Assert.NotNull(fa.BackgroundImage)
                fa.Close()

                ' the property panes listed in the tool bar's box
                Premi(f, "buINIT")
                Assert.Equal(3, CType(Campo(f, "comSelPro"), ToolStripComboBox).Items.Count)

                ' the locale data set shown in a window, then in a modal one
                Premi(f, "Button9")
                Dim fds As Form = Application.OpenForms.Cast(Of Form).Single(Function(x) x.Text = BaseApp.Current.LocaleDataSet.DataSetName)
                Assert.True(fds.Controls.OfType(Of DataGridView).Single.Rows.Count > 0)
                fds.Close()
                Premi(f, "Button22")
                Assert.Contains(mTesti, Function(s) s.StartsWith(BaseApp.Current.LocaleDataSet.DataSetName & "|"))

                ' the stopwatch: the time since the start, then its caption back
                Dim bu As Button = CType(Campo(f, "Button20"), Button)
                Premi(f, "Button20")
                HomeTests.Attendi(Function() bu.Text = BaseApp.GetString("adesso"))
                Premi(f, "Button20")
                Assert.Equal("Start / Stop", bu.Text)

                ' the test string through the locale data
                Premi(f, "Button26")
                Assert.Contains(mTesti, Function(s) s.Contains("Stringa di prova"))

                ' the authorizations editor lists the library for the chosen user
                Premi(f, "Button19")
                Dim fea As Form = Application.OpenForms.OfType(Of Jallavik.Framework.Users.frmEditorAutorizzazioni).Single
                Assert.True(fea.Controls.OfType(Of DataGridView).Single.Rows.Count >= 8)
                fea.Close()

                ' the standard 98/37/CE exported to C:\CEM-<date>.XML; the tables filled again afterwards
                Premi(f, "buEsporta")
                Premi(f, "Button1")
                Assert.DoesNotContain(mTesti, Function(s) s.StartsWith("ERROR|"))
            End Using
            Dim sFile As String = Directory.GetFiles(sC, "CEM-*.XML").Single
            Assert.Contains(gNorma.ToString, File.ReadAllText(sFile))
            File.Move(sFile, Path.Combine(sC, "CEM-20090310-103000-400.XML"))
            ' and imported from the fixed file by a new bench, after its tables were filled
            Using f As New Form1
                f.Show()
                Premi(f, "Button1")
                Premi(f, "buImporta")
                Assert.NotNull(CType(Campo(f, "dsCemFU"), cemfuDataSet).Norma.FindByGUID(gNorma))
            End Using
            Directory.Delete(sC, True)
        End Using
    End Sub

End Class
