' Export and import tests for machines, standards and collections, run through the real forms. The
' constructor seeds a connected set of rows (company, project, two machines, technical file,
' sheet, risk links, sign, hazard, standard, requirement, blob, attachment and one Statistiche row
' per GUID) under fresh GUIDs. xUnit creates a new instance for each test, so every test gets its
' own rows and its own temp folder. Fotografia and Svuota touch only those GUIDs: a snapshot taken
' before export must equal the one taken after importing into the emptied tables. Forms are driven
' by reflection (Controllo, Chiama) or through MainWindow, and modal dialogs are answered from a
' timer (Sul) or by MainWindow.Answering.
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Xml.Linq
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine

''' <summary>
''' Export and import of machines, standards and collections through the forms' own code, on rows put
''' in the stand-in database (new GUIDs each time).
''' </summary>
Public Class ExpImpTests

    '-- le tabelle seminate, nell'ordine in cui si cancellano e si confrontano
    Private Shared ReadOnly arrTabelle() As String = {"Azienda", "AziendaLogo", "Progetto", "Macchina", "FascicoloTecnico", "docFTAS", "docFTASScheda", "docFTASSchedaVR",
        "relVRCartello", "relVRPericolo", "relVRRequisito", "norCartello", "norPericolo", "Norma", "Requisito", "relMacchinaNorma", "fraBLOB", "relRTFAllegato", "Statistiche"}

    ''' <summary>
    ''' Maps short keys to the seeded GUIDs. Some GUIDs are shared across tables, for example F2 is
    ''' both a FascicoloTecnico and a docFTAS row, and each key also owns a Statistiche row.
    ''' </summary>
    Private g As New Dictionary(Of String, Guid)
    ''' <summary>
    ''' A folder unique to this test instance, so that export files from different tests never
    ''' collide.
    ''' </summary>
    Private sCartella As String = Path.Combine(Path.GetTempPath(), "expimp-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        TestApp.Start()
        Directory.CreateDirectory(sCartella)
        ' All GUIDs are drawn before any insert because the rows refer to each other, some of them
        ' to rows inserted further down (docFTAS points to the standard N before Norma is
        ' written).
        For Each s As String In {"A", "P", "M", "M2", "F1", "F2", "S", "V", "RC", "RP", "RR", "C", "H", "N", "R", "MN", "B", "RA"}
            g(s) = Guid.NewGuid()
        Next
        ' Codes are made from the first 8 characters of the GUID, for example "AZ-" followed by 8
        ' hex digits, so repeated runs do not clash on CI.
        Sql("INSERT INTO Azienda (GUID, CI, RagioneSociale) VALUES (@p0, @p1, 'Officine Test')", g("A"), "AZ-" & g("A").ToString.Substring(0, 8))
        Sql("INSERT INTO AziendaLogo (GUID, Logo) VALUES (@p0, @p1)", g("A"), New Byte() {1, 2, 3})
        Sql("INSERT INTO Progetto (GUID, GUIDP_Azienda, CI, flLinea) VALUES (@p0, @p1, 'Linea 1', 0)", g("P"), g("A"))
        Sql("INSERT INTO Macchina (GUID, GUIDP_Progetto, CI, DS, Anno, flLinea) VALUES (@p0, @p1, @p2, 'Pressa idraulica', 2020, 0)", g("M"), g("P"), "MAC-" & g("M").ToString.Substring(0, 8))
        Sql("INSERT INTO Macchina (GUID, GUIDP_Progetto, CI, DS, Anno, flLinea) VALUES (@p0, @p1, @p2, 'Robot di saldatura', 2021, 0)", g("M2"), g("P"), "MAC-" & g("M2").ToString.Substring(0, 8))
        ' F2's node bounds 2 and 3 fall inside F1's 1 and 4, which places the AS1 entry under the
        ' S10 entry.
        Sql("INSERT INTO FascicoloTecnico (GUID, GUIDP_Macchina, Tipo, CI, Titolo, NodoSX, NodoDX) VALUES (@p0, @p1, 'S10', '1', 'Analisi dei rischi', 1, 4)", g("F1"), g("M"))
        Sql("INSERT INTO FascicoloTecnico (GUID, GUIDP_Macchina, Tipo, CI, Titolo, NodoSX, NodoDX) VALUES (@p0, @p1, 'AS1', '1.1', 'Scheda pressa', 2, 3)", g("F2"), g("M"))
        ' The docFTAS row reuses F2's GUID, which ties the sheet document to that technical-file
        ' entry.
        Sql("INSERT INTO docFTAS (GUID, GUIDP_Norma, CI, Titolo) VALUES (@p0, @p1, '1.1', 'Scheda pressa')", g("F2"), g("N"))
        Sql("INSERT INTO docFTASScheda (GUID, GUIDP_DOC, GUIDP_Requisito, CI, Ordine) VALUES (@p0, @p1, @p2, 'Req 1', 1)", g("S"), g("F2"), g("R"))
        Sql("INSERT INTO docFTASSchedaVR (GUID, GUIDP_DOC, CI, Rischio) VALUES (@p0, @p1, 'Schiacciamento', 3)", g("V"), g("S"))
        Sql("INSERT INTO relVRCartello (GUID, GUIDP_VR, GUIDP_Cartello) VALUES (@p0, @p1, @p2)", g("RC"), g("V"), g("C"))
        Sql("INSERT INTO relVRPericolo (GUID, GUIDP_VR, GUIDP_Pericolo) VALUES (@p0, @p1, @p2)", g("RP"), g("V"), g("H"))
        Sql("INSERT INTO relVRRequisito (GUID, GUIDP_VR, GUIDP_Requisito) VALUES (@p0, @p1, @p2)", g("RR"), g("V"), g("R"))
        Sql("INSERT INTO norCartello (GUID, CI, DS, Immagine) VALUES (@p0, @p1, 'Obbligo guanti', @p2)", g("C"), "CAR-" & g("C").ToString.Substring(0, 8), New Byte() {9, 8, 7})
        Sql("INSERT INTO norPericolo (GUID, CI, DS) VALUES (@p0, 'PER-1', 'Schiacciamento')", g("H"))
        Sql("INSERT INTO Norma (GUID, CI, Titolo, Tipo, SYS) VALUES (@p0, @p1, 'Sicurezza del macchinario', 'A', 0)", g("N"), "EN-" & g("N").ToString.Substring(0, 8))
        Sql("INSERT INTO Requisito (GUID, GUIDP_Norma, CI, Titolo) VALUES (@p0, @p1, '5.1', 'Ripari')", g("R"), g("N"))
        Sql("INSERT INTO relMacchinaNorma (GUID, GUIDP_Macchina, GUIDP_Norma) VALUES (@p0, @p1, @p2)", g("MN"), g("M"), g("N"))
        Sql("INSERT INTO fraBLOB (GUID, CI, Estensione, Dati) VALUES (@p0, 'foto.png', 'png', @p1)", g("B"), New Byte() {4, 5, 6})
        Sql("INSERT INTO relRTFAllegato (GUID, GUIDP_RTF, GUIDP_BLOB) VALUES (@p0, @p1, @p2)", g("RA"), g("F2"), g("B"))
        ' Every key gets a Statistiche row with the same fixed dates, so modification times are
        ' identical before export and after import.
        For Each k As String In g.Keys
            Sql("INSERT INTO Statistiche (GUID, dtCreazione, dtModifica, ContatoreModifiche) VALUES (@p0, @p1, @p1, 1)", g(k), New Date(2024, 1, 1))
        Next
    End Sub

#Region "Aiuti"
    Private Shared Function Leggi(ByVal sSQL As String, ByVal ParamArray valori() As Object) As DataTable
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sSQL, BaseApp.Current.ConnectionMan.MyConnection("Tests"))
            For i As Integer = 0 To valori.Length - 1
                da.SelectCommand.Parameters.AddWithValue("@p" & i, valori(i))
            Next
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Le righe seminate di ogni tabella, come testo ordinato.
    ''' </summary>
    Private Function Fotografia() As List(Of String)
        ' Each row becomes "table:" followed by its column values joined with "|". Byte arrays are
        ' written as Base64, and DBNull becomes an empty string.
        Dim lis As New List(Of String)
        For Each t As String In arrTabelle
            For Each k As String In g.Keys
                ' The table name is concatenated into the SQL, but it only ever comes from
                ' arrTabelle.
                For Each r As DataRow In Leggi("SELECT * FROM " & t & " WHERE GUID = @p0", g(k)).Rows
                    lis.Add(t & ":" & String.Join("|", r.ItemArray.Select(Function(o) If(TypeOf o Is Byte(), Convert.ToBase64String(CType(o, Byte())), o.ToString))))
                Next
            Next
        Next
        ' Sorting makes the comparison independent of the order in which tables and keys were
        ' read, so Assert.Equal compares the two lists element by element.
        lis.Sort()
        Return lis
    End Function

    Private Sub Svuota()
        For Each t As String In arrTabelle
            For Each k As String In g.Keys
                ' A GUID shared by several tables is deleted from each of them, and keys without a
                ' row in a table simply delete nothing.
                Sql("DELETE FROM " & t & " WHERE GUID = @p0", g(k))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Designer controls are reached as properties of the form, public or not. A wrong name makes
    ''' GetProperty return Nothing, and the next line then throws.
    ''' </summary>
    Private Shared Function Controllo(Of T)(ByVal frm As Form, ByVal sNome As String) As T
        Dim p As PropertyInfo = frm.GetType.GetProperty(sNome, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Return CType(p.GetValue(frm), T)
    End Function

    Private Shared Sub Chiama(ByVal frm As Form, ByVal sMetodo As String)
        ' Only non-public instance methods without parameters can be called this way.
        frm.GetType.GetMethod(sMetodo, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing)
    End Sub

    ''' <summary>
    ''' Quando si apre una finestra modale di tipo T, le fa fare azione.
    ''' </summary>
    Private Shared Function Sul(Of T As Form)(ByVal azione As Action(Of T)) As Timer
        ' This is a WinForms timer, so it ticks on the UI thread, and it keeps ticking while a
        ' modal dialog runs its own message loop; that is how the action reaches the dialog. The
        ' action runs on the first matching modal form of each tick and can run again on the next
        ' tick while the dialog stays open. The timer only stops when it is disposed, which is why
        ' callers wrap it in Using.
        Dim tim As New Timer With {.Interval = 100}
        AddHandler tim.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If TypeOf f Is T AndAlso f.Modal Then
                                         azione(DirectCast(f, T))
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tim.Start()
        Return tim
    End Function

    ''' <summary>
    ''' Risponde al dialogo dei conflitti (frmImportMessage) quando si apre.
    ''' </summary>
    Private Shared Function Rispondi(ByVal eScelta As enUserFeedback, ByVal bSempre As Boolean) As Timer
        ' Sets the choice and the "always" box, then confirms with OK.
        Return Sul(Of frmImportMessage)(Sub(m)
                                            m.UserFeedback = eScelta
                                            Controllo(Of CheckBox)(m, "cheAlways").Checked = bSempre
                                            Controllo(Of Button)(m, "buOk").PerformClick()
                                        End Sub)
    End Function

    ''' <summary>
    ''' iFiltro is the save dialog's filter index; the tests pair 1 with a compressed CEM file, 2
    ''' with XML and 3 with EPUB.
    ''' </summary>
    Private Function EsportaMacchina(ByVal iFiltro As Integer, ByVal sEstensione As String, Optional ByVal bImpostazioni As Boolean = False) As String
        Dim sFile As String = Path.Combine(sCartella, "macchina." & sEstensione)
        Using frm As New frmExportMacchina
            frm.Show()
            Controllo(Of TextBox)(frm, "txtFileName").Text = sFile
            Controllo(Of SaveFileDialog)(frm, "diaSave").FilterIndex = iFiltro
            '-- le macchine seminate, non quelle di altri test
            For Each lvi As ListViewItem In Controllo(Of Framework.UI.ucDataListView)(frm, "grdPreview").Items
                ' A row is checked when its GUID is one of the seeded ones, so both seeded
                ' machines are exported and nothing else.
                lvi.Checked = g.ContainsValue(CType(CType(lvi.Tag, DataRowView)("GUID"), Guid))
            Next
            If bImpostazioni Then
                '-- nel dialogo delle impostazioni si spuntano quelle generali
                Using tim As Timer = Sul(Of frmSubExpImpAboutConfig)(Sub(c)
                                                                        Dim lis As CheckedListBox = Controllo(Of CheckedListBox)(c, "lisConfig")
                                                                        For i As Integer = 0 To lis.Items.Count - 1
                                                                            lis.SetItemChecked(i, True)
                                                                        Next
                                                                        Controllo(Of Button)(c, "buOk").PerformClick()
                                                                    End Sub)
                    ' The settings dialog is modal, so this click blocks until the timer's action
                    ' has checked every entry and pressed OK.
                    Controllo(Of Button)(frm, "buExportConfig").PerformClick()
                End Using
            End If
            ' The export happens inside this click, before Using disposes the form, so the file
            ' exists when it is returned.
            Controllo(Of Button)(frm, "buOk").PerformClick()
        End Using
        Return sFile
    End Function

    ''' <summary>
    ''' Importa tutte le macchine del file (mostrato, non modale); i conflitti si saltano.
    ''' </summary>
    Private Function ImportaMacchina(ByVal sFile As String, ByVal bCompresso As Boolean) As String
        ' Any conflict is answered with skip and "always". The form is shown non-modally, so the
        ' clicks run directly on this thread. Using disposes the form, then the command, then the
        ' timer.
        Using tim As Timer = Rispondi(enUserFeedback.eUserSkip, True), cmd As New DataObjectCommandImpExp("Import"), frm As New frmImportMacchina(cmd)
            frm.Show()
            Controllo(Of TextBox)(frm, "txtFileName").Text = sFile
            ' isCompress must be set before priPreview reads the file.
            cmd.isCompress = bCompresso
            Chiama(frm, "priPreview")
            Controllo(Of Button)(frm, "buAll").PerformClick()
            Controllo(Of Button)(frm, "buOk").PerformClick()
            ' The error label text is returned; it is empty unless the file was refused (see the
            ' refused-file test).
            Return Controllo(Of Label)(frm, "labFileError").Text
        End Using
    End Function
#End Region

    ''' <summary>
    ''' The two machines of one project exported (compressed and as XML) and imported through File > Importa >
    ''' Macchina into a database without them: nothing is asked, not even about the company and project the
    ''' first machine's step wrote, and the rows come back as they were; a simulation writes nothing.
    ''' </summary>
    <Fact>
    Public Sub MachinesExportedAndImportedIntoAnEmptiedDatabase()
        ' The snapshot is taken before anything is deleted; both imports must reproduce it
        ' exactly.
        Dim arrPrima As List(Of String) = Fotografia()
        Dim sFile As String = EsportaMacchina(1, "CEM")
        ' The CEM file is read as gzip, and the second machine's GUID must appear in its text,
        ' which proves both machines were exported.
        Using gz As New GZipStream(File.OpenRead(sFile), CompressionMode.Decompress), sr As New StreamReader(gz)
            Assert.Contains(g("M2").ToString, sr.ReadToEnd())
        End Using
        Dim sXML As String = EsportaMacchina(2, "XML")
        Assert.Contains(g("RA").ToString, File.ReadAllText(sXML))
        Svuota()
        Using f As mdiMain = MainWindow.Open()
            ' A simulated import must ask nothing (the tables are empty) and write nothing, so the
            ' snapshot stays empty.
            Assert.Equal(0, Importa(f, "mnuFileImportMacchina", sFile, enUserFeedback.eUserSkip, False, bSimula:=True))
            Assert.Empty(Fotografia())
            ' After a real import the rows, Statistiche included, must match the first snapshot.
            Assert.Equal(0, Importa(f, "mnuFileImportMacchina", sFile, enUserFeedback.eUserSkip, False))
            Assert.Equal(arrPrima, Fotografia())
            Svuota()
            Assert.Equal(0, Importa(f, "mnuFileImportMacchina", sXML, enUserFeedback.eUserSkip, False))
            Assert.Equal(arrPrima, Fotografia())
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ADamagedOrForeignFileIsRefused()
        Dim sDanneggiato As String = Path.Combine(sCartella, "rotto.CEM")
        ' A few bytes that do not form a complete export must be refused with the load error.
        File.WriteAllBytes(sDanneggiato, New Byte() {31, 139, 8, 0, 1, 2, 3})
        Assert.Equal(BaseApp.GetString("Non è stato possibile caricare il file."), ImportaMacchina(sDanneggiato, True))
        Dim sEstraneo As String = Path.Combine(sCartella, "altro.XML")
        Dim ds As New DataSet("AltroDataSet")
        ' A well-formed DataSet under a different name must get the format error instead of the
        ' load error.
        ds.Tables.Add("Macchina").Columns.Add("GUID", GetType(Guid))
        ds.WriteXml(sEstraneo, XmlWriteMode.WriteSchema)
        Assert.Equal(BaseApp.GetString("Il formato o la versione del file non è valido."), ImportaMacchina(sEstraneo, False))
    End Sub

    <Fact>
    Public Sub ChosenSettingsTravelWithTheFileAndAreShownAtTheImport()
        ' A system-level message is stored and the current user asks for all settings to be
        ' exported. The Finally clears both so other tests are unaffected.
        Dim sChiave As String = "CEM464.import:config.CheckVersion.Message"
        clUtente.SystemUser.Configurazione(sChiave) = "Leggere le istruzioni di montaggio"
        clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config") = "ALL"
        Try
            Dim sFile As String = EsportaMacchina(1, "CEM", True)
            Dim sMostrato As String = Nothing
            ' The timer captures the message the import shows and closes it, so the import can go
            ' on.
            Using tim As Timer = Sul(Of frmMsgBoxExtraInfo)(Sub(m)
                                                                sMostrato = m.Info
                                                                m.Close()
                                                            End Sub)
                ImportaMacchina(sFile, True)
            End Using
            Assert.Equal("Leggere le istruzioni di montaggio", sMostrato)
        Finally
            clUtente.SystemUser.Configurazione(sChiave) = String.Empty
            clUtente.CurrentUser.Configurazione("CEM464.ExpImp.System.Config") = String.Empty
        End Try
    End Sub

    <Fact>
    Public Sub MachineEPUBIsAValidBook()
        Dim sFile As String = EsportaMacchina(3, "EPUB")
        Using z As New ZipArchive(File.OpenRead(sFile))
            ' The first entry of an EPUB must be "mimetype" with exactly this content.
            Assert.Equal("mimetype", z.Entries(0).FullName)
            Using sr As New StreamReader(z.Entries(0).Open())
                Assert.Equal("application/epub+zip", sr.ReadToEnd())
            End Using
            Dim xContainer As XDocument = XDocument.Load(z.GetEntry("META-INF/container.xml").Open())
            ' container.xml names the package file. Its manifest items are read relative to OEBPS,
            ' and the text of every page is joined together for the content checks.
            Dim sOPF As String = xContainer.Descendants().First(Function(x) x.Name.LocalName = "rootfile").Attribute("full-path").Value
            Dim xOPF As XDocument = XDocument.Load(z.GetEntry(sOPF).Open())
            Dim arrPagine = xOPF.Descendants().Where(Function(x) x.Name.LocalName = "item").Select(Function(x) "OEBPS/" & x.Attribute("href").Value).ToList()
            Dim sTesti As String = String.Join("", arrPagine.Select(Function(p) XDocument.Load(z.GetEntry(p).Open()).ToString))
            Assert.Contains("Pressa idraulica", sTesti)
            Assert.Contains("Scheda pressa", sTesti)
        End Using
    End Sub

    Private Function EsportaNorma(ByVal iFiltro As Integer, ByVal sEstensione As String) As String
        Dim sFile As String = Path.Combine(sCartella, "norma." & sEstensione)
        Using frm As New frmExportNorma
            frm.Show()
            Controllo(Of TextBox)(frm, "txtFileName").Text = sFile
            Controllo(Of SaveFileDialog)(frm, "diaSave").FilterIndex = iFiltro
            Dim grd As Framework.UI.ucDataListView = Controllo(Of Framework.UI.ucDataListView)(frm, "grdPreview")
            ' The seeded standard is selected by GUID, because its position in the grid depends on
            ' the other rows in the database.
            grd.SelectedIndex = IndiceDi(grd, g("N"))
            Controllo(Of Button)(frm, "buOk").PerformClick()
        End Using
        Return sFile
    End Function

    <Fact>
    Public Sub StandardEPUBHasAPagePerStandard()
        Using z As New ZipArchive(File.OpenRead(EsportaNorma(3, "EPUB")))
            Assert.Equal("mimetype", z.Entries(0).FullName)
            ' The first page must carry the standard's title.
            Assert.Contains("Sicurezza del macchinario", XDocument.Load(z.GetEntry("OEBPS/p0.xhtml").Open()).ToString)
        End Using
    End Sub

    Private Shared Function IndiceDi(ByVal grd As Framework.UI.ucDataListView, ByVal gGUID As Guid) As Integer
        For i As Integer = 0 To grd.Items.Count - 1
            ' Rows are selected one by one because SelectedGUID reads the current selection. When
            ' nothing matches, -1 is returned and the last row is left selected.
            grd.SelectedIndex = i
            If grd.SelectedGUID = gGUID Then Return i
        Next
        Return -1
    End Function

    ' ----- File > sMenu: the modal import form gets sFile and its OK from the message loop, as a click; the
    ' conflict dialog is answered eScelta (bSempre: "always"); a .XML file is read uncompressed. Returns how many
    ' times it asked. The form creates its data objects through factory, when one is given. -----
    Private Shared Function Importa(ByVal f As mdiMain, ByVal sMenu As String, ByVal sFile As String, ByVal eScelta As enUserFeedback, ByVal bSempre As Boolean, Optional ByVal gNorma As Guid = Nothing, Optional ByVal bSimula As Boolean = False, Optional ByVal factory As DataObjectFactory = Nothing) As Integer
        ' iDomande counts conflict dialogs. boAvviato makes sure the setup runs only for the first
        ' other form, which is the import form; any later form is left alone.
        Dim iDomande As Integer = 0
        Dim boAvviato As Boolean = False
        MainWindow.Answering(Sub(frm)
                                 If TypeOf frm Is frmImportMessage Then
                                     iDomande += 1
                                     CType(frm, frmImportMessage).UserFeedback = eScelta
                                     CType(MainWindow.Item(frm, "cheAlways"), CheckBox).Checked = bSempre
                                     CType(MainWindow.Item(frm, "buOk"), Button).PerformClick()
                                 ElseIf Not boAvviato Then
                                     boAvviato = True
                                     ' The factory field is replaced before the preview, so every
                                     ' data object the form creates comes from it.
                                     If factory IsNot Nothing Then frm.GetType.GetField("factory", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, factory)
                                     CType(MainWindow.Item(frm, "txtFileName"), TextBox).Text = sFile
                                     CType(MainWindow.Item(frm, "InternalCommand"), DataObjectCommandImpExp).isCompress = Not sFile.EndsWith(".XML")
                                     MainWindow.Invoke(frm, "priPreview")
                                     If bSimula Then CType(MainWindow.Item(frm, "cheSimulation"), CheckBox).Checked = True
                                     If TypeOf frm Is frmImportMacchina Then MainWindow.Click(frm, "buAll")
                                     If TypeOf frm Is frmImportNorma Then Seleziona(frm, gNorma)
                                     ' OK is clicked through BeginInvoke, so it runs from the
                                     ' form's message loop after this callback has returned.
                                     frm.BeginInvoke(New Action(Sub() CType(MainWindow.Item(frm, "buOk"), Button).PerformClick()))
                                 End If
                             End Sub, Sub() MainWindow.Click(f, sMenu))
        Return iDomande
    End Function

    ' ----- Selects the row of g in the form's grid -----
    Private Shared Sub Seleziona(ByVal frm As Form, ByVal g As Guid)
        Dim grd As Framework.UI.ucDataListView = CType(MainWindow.Item(frm, "grdPreview"), Framework.UI.ucDataListView)
        ' First throws when g is not in the grid, which fails the test at this point.
        grd.SelectedIndex = Enumerable.Range(0, grd.Items.Count).First(Function(i)
                                                                          grd.SelectedIndex = i
                                                                          Return grd.SelectedGUID = g
                                                                      End Function)
    End Sub

    ' ----- The export form frm, shown, writes sFile (compressed, or XML for a .XML file) -----
    Private Shared Function Esporta(ByVal frm As Form, ByVal sFile As String) As String
        ' Using disposes the form that was passed in. FilterIndex is 2 for a .XML file and 1
        ' otherwise, and OK is enabled explicitly before it is clicked.
        Using frm
            frm.Show()
            CType(MainWindow.Item(frm, "txtFileName"), TextBox).Text = sFile
            CType(MainWindow.Item(frm, "diaSave"), SaveFileDialog).FilterIndex = If(sFile.EndsWith(".XML"), 2, 1)
            If TypeOf frm Is frmExportMacchina Then CType(MainWindow.Item(frm, "grdPreview"), Framework.UI.ucDataListView).CheckedAll()
            CType(MainWindow.Item(frm, "buOk"), Button).Enabled = True
            MainWindow.Click(frm, "buOk")
        End Using
        Return sFile
    End Function

    ''' <summary>
    ''' File > Import of a machine, a collection (as XML), a standard over the rows already there: the conflict
    ''' dialog opens, "always" asks once, and skip, overwrite if newer, overwrite and new copy act on the database.
    ''' </summary>
    <Fact>
    Public Sub ImportShownModallyAsksAndActsOnTheConflicts()
        TestApp.Start()
        ' This test builds its own rows through HomeTests and MainWindow.Sql instead of relying on
        ' the constructor's seed. sId keeps names unique across runs, and the local sCartella
        ' shadows the field with the temp folder; the three files are deleted at the end.
        Dim sId As String = Guid.NewGuid.ToString("N")
        Dim gN As Guid = HomeTests.Norma("EN " & sId, "Prima")
        Dim sCartella As String = Path.GetTempPath
        HomeTests.Macchina("Pressa " & sId, "LAV")
        MainWindow.Sql("INSERT INTO norCartello (GUID, CI, DS) VALUES (@p0, @p1, 'Guanti')", Guid.NewGuid, "CAR " & sId)
        ' The standard and two new requirements (each with its GUID as CI) get Statistiche rows
        ' with a fixed date, giving three rows that can conflict.
        For Each g As Guid In {gN, Guid.NewGuid, Guid.NewGuid}
            If g <> gN Then MainWindow.Sql("INSERT INTO Requisito (GUID, GUIDP_Norma, CI) VALUES (@p0, @p1, @p0)", g, gN)
            MainWindow.Sql("INSERT INTO Statistiche (GUID, dtCreazione, dtModifica) VALUES (@p0, @p1, @p1)", g, New Date(2024, 1, 1))
        Next
        Dim sMacchina As String = Esporta(New frmExportMacchina, Path.Combine(sCartella, sId & "m.CEM"))
        Dim sRaccolta As String = Esporta(New frmExportRaccolta, Path.Combine(sCartella, sId & "r.XML"))
        Dim sNorma As String = Path.Combine(sCartella, sId & "n.CEM")
        Using frm As New frmExportNorma
            frm.Show()
            CType(MainWindow.Item(frm, "txtFileName"), TextBox).Text = sNorma
            Seleziona(frm, gN)
            MainWindow.Click(frm, "buOk")
        End Using
        ' The database now says "Dopo" while the file still holds "Prima", and the Statistiche
        ' dates are untouched, so the file is not newer.
        MainWindow.Sql("UPDATE Norma SET DS = 'Dopo' WHERE GUID = @p0", gN)
        Using f As mdiMain = MainWindow.Open()
            ' With "always" set, a single question covers all conflicts.
            Assert.Equal(1, Importa(f, "mnuFileImportMacchina", sMacchina, enUserFeedback.eUserSkip, True))
            Assert.Equal(1, Importa(f, "mnuFileImportCollection", sRaccolta, enUserFeedback.eUserSkip, True))
            ' the standard and its two requirements
            Assert.Equal(3, Importa(f, "mnuFileImportNorma", sNorma, enUserFeedback.eUserSkip, False, gN))
            Assert.Equal("Dopo", MainWindow.Scalar("SELECT DS FROM Norma WHERE GUID = @p0", gN))
            ' the file's standard is no newer than the database's
            Assert.Equal(1, Importa(f, "mnuFileImportNorma", sNorma, enUserFeedback.eUserOverwriteNew, True, gN))
            Assert.Equal("Dopo", MainWindow.Scalar("SELECT DS FROM Norma WHERE GUID = @p0", gN))
            Assert.Equal(1, Importa(f, "mnuFileImportNorma", sNorma, enUserFeedback.eUserOverwrite, True, gN))
            Assert.Equal("Prima", MainWindow.Scalar("SELECT DS FROM Norma WHERE GUID = @p0", gN))
            ' the requirements follow their copied standard unasked
            Assert.Equal(1, Importa(f, "mnuFileImportNorma", sNorma, enUserFeedback.eUserCreateCopy, False, gN))
            Assert.Equal(2, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Norma WHERE CI = @p0", "EN " & sId)))
            f.Close()
        End Using
        For Each s As String In {sMacchina, sRaccolta, sNorma}
            File.Delete(s)
        Next
    End Sub

    ''' <summary>
    ''' File > Esporta and File > Importa when the form cannot create its data object (definitions without any):
    ''' the error is shown (2602; 2702 and then 2704, import stopped), not the job's success (2601, 2701).
    ''' </summary>
    <Fact>
    Public Sub ADataObjectThatCannotBeCreatedIsShownAsAnError()
        ' Both files are exported with the normal factory first. The factory built afterwards
        ' reads a definitions file with no data objects, so it can create none.
        Dim sMacchina As String = EsportaMacchina(1, "CEM")
        Dim sNorma As String = EsportaNorma(1, "CEM")
        Directory.CreateDirectory(Path.Combine(sCartella, "Resources", "DataObjects"))
        File.WriteAllText(Path.Combine(sCartella, "Resources", "DataObjects", "cemfu.xml"), "<DataObjects/>")
        Dim vuota As New DataObjectFactory("cemfu", sCartella)
        Using f As mdiMain = MainWindow.Open()
            For Each sMenu As String In {"mnuFileExportMacchina", "mnuFileExportNorma"}
                ' boAvviato is reset for each menu so that each export form gets set up once.
                Dim boAvviato As Boolean = False
                MainWindow.Answering(Sub(frm)
                                         If boAvviato Then Return
                                         boAvviato = True
                                         frm.GetType.GetField("factory", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, vuota)
                                         CType(MainWindow.Item(frm, "txtFileName"), TextBox).Text = Path.Combine(sCartella, sMenu & ".CEM")
                                         If TypeOf frm Is frmExportNorma Then Seleziona(frm, g("N")) Else CType(MainWindow.Item(frm, "grdPreview"), Framework.UI.ucDataListView).CheckedAll()
                                         frm.BeginInvoke(New Action(Sub() CType(MainWindow.Item(frm, "buOk"), Button).PerformClick()))
                                     End Sub, Sub() MainWindow.Click(f, sMenu))
                ' The export must end with event 2602 naming the target file, not with the success
                ' event.
                Assert.Equal(2602, BaseApp.Current.EventMan.LastID)
                Assert.Contains(sMenu & ".CEM", BaseApp.Current.EventMan.LastText)
            Next
            Importa(f, "mnuFileImportMacchina", sMacchina, enUserFeedback.eUserSkip, False, factory:=vuota)
            ' The import stops with 2704 for both machine and standard.
            Assert.Equal(2704, BaseApp.Current.EventMan.LastID)
            Importa(f, "mnuFileImportNorma", sNorma, enUserFeedback.eUserSkip, False, g("N"), factory:=vuota)
            Assert.Equal(2704, BaseApp.Current.EventMan.LastID)
            f.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A standard whose requirement has an attachment, with no image in the file, comes back with its attachment.
    ''' </summary>
    <Fact>
    Public Sub StandardImportedWithAnAttachmentAndNoImage()
        ' Adding RA2 to g means Svuota deletes it too. It links the requirement to a blob GUID
        ' that has no fraBLOB row, so the file carries no image.
        g("RA2") = Guid.NewGuid()
        Sql("INSERT INTO relRTFAllegato (GUID, GUIDP_RTF, GUIDP_BLOB) VALUES (@p0, @p1, @p2)", g("RA2"), g("R"), Guid.NewGuid())
        Dim sFile As String = EsportaNorma(1, "CEM")
        Svuota()
        Using f As mdiMain = MainWindow.Open()
            Importa(f, "mnuFileImportNorma", sFile, enUserFeedback.eUserSkip, False, g("N"))
            f.Close()
        End Using
        ' After the import into the emptied tables, the attachment row must be back.
        Assert.Equal(1, Leggi("SELECT * FROM relRTFAllegato WHERE GUID = @p0", g("RA2")).Rows.Count)
    End Sub

End Class
