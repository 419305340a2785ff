Imports System.IO
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' The main window's data commands: backup and restore, export and import, test import, reports, the search
''' box, the hidden animation, the change of user and the authorization prompts.
''' </summary>
Public Class MainWindowDataTests

    ' ----- Picks a user in the login window and types the password -----
    Private Shared Sub Accedi(ByVal frm As Form, ByVal u As clUtente, ByVal sPassword As String)
        Dim cbo As ComboBox = CType(MainWindow.Item(frm, "comUtente"), ComboBox)
        cbo.SelectedItem = cbo.Items.Cast(Of DataRowView).First(Function(r) r("CI").ToString = u.Campi("CI"))
        CType(MainWindow.Item(frm, "txtPassword"), TextBox).Text = sPassword
        frm.DialogResult = DialogResult.OK
    End Sub

    ' ----- How many times a message went to the event log -----
    Private Shared Function Eventi(ByVal iID As Integer) As Integer
        Return CInt(MainWindow.Scalar("SELECT COUNT(*) FROM fraEventLog WHERE ID = @p0", iID))
    End Function

    ''' <summary>
    ''' File > Backup DB writes the database through clRANU; File > Restore DB (after message 139, children
    ''' closed) brings it back from the file chosen in comOpenDB: a row added since is gone, a row changed since
    ''' is as it was.
    ''' </summary>
    <Fact>
    Public Sub BackupAndRestoreTheDatabase()
        Dim sFile As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".BAK")
        Dim gPrima As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO Modelli (GUID, Nome, Testo) VALUES (@p0, 'prima', 'prima')", gPrima)
        Con(Nothing, Sub(f)
                         BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Yes
                         Assert.True(f.BackupDB(sFile))
                         Assert.True(File.Exists(sFile))
                         Assert.Empty(f.MdiChildren)
                         Dim g As Guid = Guid.NewGuid
                         MainWindow.Sql("INSERT INTO Modelli (GUID, Nome, Testo) VALUES (@p0, 'dopo', 'dopo')", g)
                         MainWindow.Sql("UPDATE Modelli SET Testo = 'dopo' WHERE GUID = @p0", gPrima)
                         f.GoHome()
                         MainWindow.Answering(Sub(frm) Scegli(frm, sFile), Sub() MainWindow.Click(f, "mnuFileRestoreDB"))
                         Assert.Empty(f.MdiChildren)
                         Assert.Equal(151, BaseApp.Current.EventMan.LastID)
                         Assert.Equal(0, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Modelli WHERE GUID = @p0", g)))
                         Assert.Equal("prima", MainWindow.Scalar("SELECT Testo FROM Modelli WHERE GUID = @p0", gPrima))
                     End Sub)
        MainWindow.Sql("DELETE FROM Modelli WHERE GUID = @p0", gPrima)
        File.Delete(sFile)
    End Sub

    ' ----- Types the file name in a file dialog and confirms it -----
    Private Shared Sub Scegli(ByVal frm As Form, ByVal sFile As String)
        Dim lis As New List(Of Control)({frm})
        For i As Integer = 0 To Integer.MaxValue
            If i >= lis.Count Then Exit For
            lis.AddRange(lis(i).Controls.Cast(Of Control))
        Next
        lis.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
        CType(frm.AcceptButton, Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The rule of the guarded File commands: a grant &amp;HFF passes, 0 passes only for the Admin GUID,
    ''' otherwise another user's grant is asked (here for Backup, id 145).
    ''' </summary>
    <Fact>
    Public Sub FileCommandsFollowTheAuthorizationRule()
        Dim capo As clUtente = Utente(enRuoliUtente.Administrator, 145, &HFF)
        Dim casi As New List(Of Tuple(Of clUtente, clUtente, Boolean)) From {
            Tuple.Create(Utente(enRuoliUtente.Operator, 145, &HFF), CType(Nothing, clUtente), True),
            Tuple.Create(CType(Nothing, clUtente), CType(Nothing, clUtente), True),
            Tuple.Create(Utente(enRuoliUtente.Operator, 145, 0), CType(Nothing, clUtente), False),
            Tuple.Create(Utente(enRuoliUtente.Operator), capo, True)}
        For Each caso In casi
            Dim lisLogin As New List(Of Form)
            Dim iPrima As Integer = Eventi(139)
            Con(caso.Item1, Sub(f)
                                BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Yes
                                MainWindow.Answering(Sub(frm)
                                                         If TypeOf frm Is frmLogin Then
                                                             If Not lisLogin.Contains(frm) Then lisLogin.Add(frm)
                                                             If caso.Item2 Is Nothing Then frm.DialogResult = DialogResult.Cancel Else Accedi(frm, caso.Item2, "pwd")
                                                         Else
                                                             frm.DialogResult = DialogResult.Cancel
                                                         End If
                                                     End Sub, Sub() MainWindow.Click(f, "mnuFileBackupDB"))
                            End Sub)
            Assert.Equal(caso.Item3, Eventi(139) > iPrima)
            ' another user is asked only when the user's own grant does not pass
            Assert.Equal(caso.Item2 IsNot Nothing OrElse Not caso.Item3, lisLogin.Count = 1)
        Next
    End Sub

    ''' <summary>
    ''' A conditional grant is confirmed with the user's own password: a wrong one gives message 9601 and
    ''' nothing (the user stays in); 9615 answered OkAll passes until quit, All passes always (saved).
    ''' </summary>
    <Fact>
    Public Sub CurrentUserConfirmsWithPassword()
        Dim u As clUtente = Utente(enRuoliUtente.Operator, 145, 1, 155, 1)
        Dim i139 As Integer = Eventi(139)
        Con(u, Sub(f)
                   Dim sPassword As String = "sbagliata"
                   Dim lisNomi As New List(Of String)
                   Dim risposta As Action(Of Form) = Sub(frm)
                                                          Dim c As frmGenericCredentials = CType(frm, frmGenericCredentials)
                                                          If c.DialogResult = DialogResult.OK Then Return
                                                          lisNomi.Add(c.UserName)
                                                          CType(MainWindow.Item(frm, "txtPassword"), TextBox).Text = sPassword
                                                          frm.DialogResult = DialogResult.OK
                                                      End Sub
                   ' 139 (the backup's own question) is logged only when the command passes
                   BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.OkAll
                   MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileBackupDB"))
                   Assert.Equal(9601, BaseApp.Current.EventMan.LastID)
                   Assert.True(u.IsLogged)
                   Assert.Equal(i139, Eventi(139))
                   sPassword = "pwd"
                   MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileBackupDB"))
                   MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileBackupDB"))
                   Assert.Equal(i139 + 2, Eventi(139))
                   BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.All
                   MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileRestoreDB"))
                   Assert.Equal(i139 + 3, Eventi(139))
                   Assert.Equal(Enumerable.Repeat(u.Campi("CI"), 3), lisNomi)
                   Assert.Equal(&HFF, CInt(MainWindow.Scalar("SELECT Valore FROM UtenteAutorizzazione WHERE GUIDP_Utente = @p0 AND ID = 155 AND GUIDOggetto IS NULL", u.UserGUID)))
               End Sub)
    End Sub

    ''' <summary>
    ''' Another user's authorization (mdiMain.Users.vb): a user whose grant is Mai refuses with message 9614,
    ''' the administrator overrides Mai, and 9616 answered Yes passes this time only.
    ''' </summary>
    <Fact>
    Public Sub AnotherUserAuthorizesByTheRules()
        Dim u As clUtente = Utente(enRuoliUtente.Operator)
        Dim altro As clUtente = Utente(enRuoliUtente.Administrator)
        Dim admin As clUtente = clUtente.CurrentUser
        Con(u, Sub(f)
                   Dim chi As clUtente = altro
                   Dim iFile As Integer = 0
                   Dim boRichiedente As Boolean = False
                   Dim risposta As Action(Of Form) = Sub(frm)
                                                          If frm.DialogResult <> DialogResult.None Then Return
                                                          If TypeOf frm Is frmLogin Then
                                                              boRichiedente = boRichiedente Or CType(MainWindow.Item(frm, "comUtente"), ComboBox).Items.Cast(Of DataRowView).Any(Function(r) r("CI").ToString = u.Campi("CI"))
                                                              Accedi(frm, chi, If(chi Is admin, "admin", "pwd"))
                                                          Else
                                                              iFile += 1
                                                              frm.DialogResult = DialogResult.Cancel
                                                          End If
                                                      End Sub
                   BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Yes
                   MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileRestoreDB"))
                   Assert.Equal(9614, BaseApp.Current.EventMan.LastID)
                   Assert.Equal(0, iFile)
                   chi = admin
                   Dim i9616 As Integer = Eventi(9616)
                   MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileRestoreDB"))
                   Assert.Equal(i9616 + 1, Eventi(9616))
                   Assert.Equal(1, iFile)
                   Assert.False(boRichiedente)
                   Assert.Equal(enValoreAutorizzazione.Mai, u.Autorizzazioni(155).Valore)
               End Sub)
    End Sub

    ''' <summary>
    ''' Export and Import of machines, standards and collections open their forms when the user holds the
    ''' command's own grant (2655, 2665, 12975, 2755, 2765, 12975) and ask another user otherwise.
    ''' </summary>
    <Fact>
    Public Sub ExportAndImportOpenTheirFormsUnderTheirGrants()
        Dim comandi() As Tuple(Of String, Integer, Type) = {
            Tuple.Create("mnuFileExportMacchina", 2655, GetType(frmExportMacchina)),
            Tuple.Create("mnuFileExportNorma", 2665, GetType(frmExportNorma)),
            Tuple.Create("mnuFileExportCollection", 12975, GetType(frmExportRaccolta)),
            Tuple.Create("mnuFileImportMacchina", 2755, GetType(frmImportMacchina)),
            Tuple.Create("mnuFileImportNorma", 2765, GetType(frmImportNorma)),
            Tuple.Create("mnuFileImportCollection", 12975, GetType(frmImportRaccolta))}
        For Each c In comandi
            Dim aperte As New List(Of Type)
            Dim risposta As Action(Of Form) = Sub(frm)
                                                  If Not aperte.Contains(frm.GetType) Then aperte.Add(frm.GetType)
                                                  frm.DialogResult = DialogResult.Cancel
                                              End Sub
            Con(Utente(enRuoliUtente.Operator, c.Item2, &HFF), Sub(f)
                                                                   For Each frm As Form In f.MdiChildren
                                                                       frm.Close()
                                                                   Next
                                                                   MainWindow.Answering(risposta, Sub() MainWindow.Click(f, c.Item1))
                                                               End Sub)
            Assert.Equal(New Type() {c.Item3}, aperte.ToArray)
            aperte.Clear()
            Con(Utente(enRuoliUtente.Operator), Sub(f) MainWindow.Answering(risposta, Sub() MainWindow.Click(f, c.Item1)))
            Assert.Equal(New Type() {GetType(frmLogin)}, aperte.ToArray)
        Next
    End Sub

    ''' <summary>
    ''' An import closes the open children only after message 2703 is confirmed; cancelled, nothing is imported.
    ''' </summary>
    <Fact>
    Public Sub ImportClosesTheChildrenOnlyAfterMessage2703()
        Con(Nothing, Sub(f)
                         Dim aperte As New List(Of Form)
                         Dim risposta As Action(Of Form) = Sub(frm)
                                                               If Not aperte.Contains(frm) Then aperte.Add(frm)
                                                               frm.DialogResult = DialogResult.Cancel
                                                           End Sub
                         BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Cancel
                         MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileImportMacchina"))
                         Assert.Equal(2703, BaseApp.Current.EventMan.LastID)
                         Assert.Contains(f.MdiChildren, Function(c) TypeOf c Is frmHome)
                         Assert.Empty(aperte)
                         BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Ok
                         MainWindow.Answering(risposta, Sub() MainWindow.Click(f, "mnuFileImportMacchina"))
                         Assert.Empty(f.MdiChildren)
                         Assert.IsType(Of frmImportMacchina)(aperte.Single)
                     End Sub)
    End Sub

    ''' <summary>
    ''' File > Test import shows only when "CEM464.ExpImp.System.Config" is ALL or IMP (the user's value, else
    ''' the system user's), and shows the data set.
    ''' </summary>
    <Fact>
    Public Sub TestImportShownOnlyForAllOrImp()
        For Each caso In {Tuple.Create("", "", False), Tuple.Create("IMP", "", True), Tuple.Create("", "ALL", True), Tuple.Create("NO", "ALL", False)}
            Dim u As clUtente = Utente(enRuoliUtente.Operator)
            u.Configurazione("CEM464.ExpImp.System.Config") = caso.Item1
            Dim sSistema As String = clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config")
            clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config") = caso.Item2
            Try
                Con(u, Sub(f)
                           Dim mnu As ToolStripItem = CType(MainWindow.Item(f, "mnuFileTestImport"), ToolStripItem)
                           Assert.Equal(caso.Item3, mnu.Available)
                           If Not caso.Item3 Then Return
                           Dim boGriglia As Boolean = False
                           MainWindow.Answering(Sub(frm)
                                                    boGriglia = frm.Controls.OfType(Of DataGridView).Any
                                                    frm.Close()
                                                End Sub, Sub() MainWindow.Click(f, "mnuFileTestImport"))
                           Assert.True(boGriglia)
                       End Sub)
            Finally
                clUtente.SystemUser.Configurazione("CEM464.ExpImp.System.Config") = sSistema
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Tools > Reports shows the chooser with all the program's reports, of every kind, by their Italian titles.
    ''' </summary>
    <Fact>
    Public Sub ReportsShowsTheChooserWithAllTheReports()
        Con(Nothing, Sub(f)
                         Dim sTitoli() As String = Nothing
                         MainWindow.Answering(Sub(frm)
                                                  sTitoli = frm.Controls.OfType(Of ListBox).Single.Items.Cast(Of DataRowView).Select(Function(r) r("Titolo").ToString).ToArray
                                                  frm.DialogResult = DialogResult.Cancel
                                              End Sub, Sub() MainWindow.Click(f, "mnuToolManReport"))
                         Assert.Equal(12, sTitoli.Length)
                         For Each s As String In {"Scheda della macchina", "Norme applicate alla macchina", "Fascicolo tecnico", "Registro eventi"}
                             Assert.Contains(s, sTitoli)
                         Next
                     End Sub)
    End Sub

    ' ----- Enter in the search box -----
    Friend Shared Sub Cerca(ByVal f As mdiMain, ByVal sTesto As String)
        Dim txt As ToolStripTextBox = CType(MainWindow.Item(f, "txtSearch"), ToolStripTextBox)
        txt.Text = sTesto
        MainWindow.Invoke(f, "txtSearch_KeyDown", txt, New KeyEventArgs(Keys.Enter))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A text search opens frmHomeSearch, the same text reuses it; with "Search all" unchecked only the
    ''' checked mnuSearchIn* tables (from LocaleDataSet "SearchTables") go to CriteriaTables.
    ''' </summary>
    <Fact>
    Public Sub SearchBoxOpensOrReusesTheSearchWithItsTables()
        Con(Nothing, Sub(f)
                         Dim cerche = Function() f.MdiChildren.OfType(Of frmHomeSearch).ToList
                         Cerca(f, "pompa")
                         Cerca(f, "pompa")
                         Assert.Equal("pompa", cerche().Single.SearchedText)
                         Assert.Empty(cerche().Single.CriteriaTables)
                         Dim tabelle = CType(MainWindow.Item(f, "mnuSearchOptions"), ToolStripDropDownItem).DropDownItems.OfType(Of ToolStripMenuItem).Where(Function(m) m.Name.StartsWith("mnuSearchIn")).ToList
                         Assert.Equal(BaseApp.Current.LocaleDataSet.Tables("SearchTables").Rows.Count, tabelle.Count)
                         Assert.All(tabelle, Sub(m) Assert.False(m.Enabled))
                         CType(MainWindow.Item(f, "mnuSearchAll"), ToolStripMenuItem).Checked = False
                         Assert.All(tabelle, Sub(m) Assert.True(m.Enabled))
                         tabelle.Single(Function(m) CStr(m.Tag) = "Macchina").Checked = True
                         Cerca(f, "motore")
                         Assert.Equal(2, cerche().Count)
                         Assert.Equal(New String() {"Macchina"}, cerche().Single(Function(s) s.SearchedText = "motore").CriteriaTables.ToArray)
                     End Sub)
    End Sub

    ''' <summary>
    ''' "help:topic" asks the help viewer for topic.htm of the help file, and opens no search.
    ''' </summary>
    <Fact>
    Public Sub SearchBoxHelpOpensTheTopic()
        Dim sCartella As String = Registratore("viewer")
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Path.Combine(sCartella, "viewer"))
        Try
            Con(Nothing, Sub(f)
                             Cerca(f, "help:cem4_Rapida")
                             Assert.Empty(f.MdiChildren.OfType(Of frmHomeSearch))
                         End Sub)
            Assert.Equal(BaseApp.HelpFile.Replace("\", "/") & "::/cem4_Rapida.htm", Consegnato(sCartella))
        Finally
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
            Directory.Delete(sCartella, True)
        End Try
    End Sub

    ''' <summary>
    ''' "about:config" opens the live configuration only for the Root role after message 9701; for others it
    ''' is searched as text. A setting added there is the Root user's own, read at his next login.
    ''' </summary>
    <Fact>
    Public Sub SearchBoxAboutConfigOnlyForRoot()
        Con(Nothing, Sub(f)
                         Cerca(f, "about:config")
                         Assert.Equal("about:config", f.MdiChildren.OfType(Of frmHomeSearch).Single.SearchedText)
                     End Sub)
        Dim u As clUtente = Utente(enRuoliUtente.Root)
        Con(u, Sub(f)
                   Cerca(f, "about:config")
                   Assert.Equal(9701, BaseApp.Current.EventMan.LastID)
                   Assert.Empty(f.MdiChildren.OfType(Of frmHomeSearch))
                   Dim frm As frmDoc = f.MdiChildren.OfType(Of frmDoc).Single
                   Assert.Equal("UtenteConfigurazione", frm.Oggetto)
                   Dim dr As DataRow = frm.Righe.NewRow
                   dr("Dato") = "CEM464.ExpImp.System.Config"
                   dr("Valore") = "ALL"
                   frm.Righe.Rows.Add(dr)
                   MainWindow.Click(f, "mnuFileSaveAll")
               End Sub)
        Dim dt As New DataTable
        dt.Columns.Add("GUID", GetType(Guid))
        dt.Rows.Add(u.UserGUID)
        Dim ancora As New clUtente(dt.Rows(0))
        Assert.True(ancora.Login("pwd"))
        Assert.Equal("ALL", ancora.Configurazione("CEM464.ExpImp.System.Config"))
    End Sub

    ''' <summary>
    ''' "PIG" in the search box, with Ctrl, Alt, Shift, Delete and U held (the keyboard state as X reports it to
    ''' Mono), starts the animation (frmAnimatedForm) and empties the box.
    ''' </summary>
    <Fact>
    Public Sub PigAnimationOnTheKeyChord()
        Const NP As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
        Dim drv As Object = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetField("driver", NP).GetValue(Nothing)
        Dim kb As Object = drv.GetType.GetField("Keyboard", NP).GetValue(Nothing)
        Dim tasti() As Byte = CType(kb.GetType.GetField("key_state_table", NP).GetValue(kb), Byte())
        Con(Nothing, Sub(f)
                         Dim prima As List(Of frmAnimatedForm) = Application.OpenForms.OfType(Of frmAnimatedForm).ToList
                         Dim txt As ToolStripTextBox = CType(MainWindow.Item(f, "txtSearch"), ToolStripTextBox)
                         txt.Text = "PIG"
                         Try
                             ' Shift, Control, Menu (Alt) down
                             tasti(&H10) = &H80 : tasti(&H11) = &H80 : tasti(&H12) = &H80
                             For Each k As Keys In {Keys.Delete, Keys.U}
                                 MainWindow.Invoke(txt.TextBox, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(k Or Keys.Control Or Keys.Alt Or Keys.Shift))
                             Next
                             MainWindow.Invoke(f, "txtSearch_KeyDown", txt, New KeyEventArgs(Keys.U Or Keys.Control Or Keys.Alt Or Keys.Shift))
                         Finally
                             tasti(&H10) = 0 : tasti(&H11) = 0 : tasti(&H12) = 0
                         End Try
                         Dim pig As frmAnimatedForm = Application.OpenForms.OfType(Of frmAnimatedForm).Except(prima).Single
                         Assert.True(pig.Visible)
                         Assert.Equal("", txt.Text)
                         pig.Close()
                     End Sub)
    End Sub

    ''' <summary>
    ''' Change user: the new user is current with the authorization handlers moved to it, the panels are
    ''' rebuilt, the windows it may not keep are closed (Home stays); the user's properties open its PRO.
    ''' </summary>
    <Fact>
    Public Sub ReloginMovesTheHandlersAndRebuildsThePanels()
        Dim r1 As clUtente = Utente(enRuoliUtente.Root)
        Dim r2 As clUtente = Utente(enRuoliUtente.Root)
        Con(r1, Sub(f)
                    BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Ok
                    Cerca(f, "about:config")
                    Assert.Single(f.MdiChildren.OfType(Of frmDoc))
                    Dim panPrima As Object = MainWindow.Item(f, "panArchivio")
                    MainWindow.Answering(Sub(frm) If TypeOf frm Is frmLogin Then Accedi(frm, r2, "pwd"), Sub() MainWindow.Click(f, "mnuUserRelogin"))
                    Assert.Equal(r2.UserGUID, clUtente.CurrentUser.UserGUID)
                    Assert.Equal(r2.Campi("CI"), CType(MainWindow.Item(f, "panUtente"), ToolStripItem).Text)
                    Assert.Null(MainWindow.Item(r1, "RequestCurrentUserAuthorizationEvent"))
                    Assert.NotNull(MainWindow.Item(clUtente.CurrentUser, "RequestAnotherUserAuthorizationEvent"))
                    Assert.NotSame(panPrima, MainWindow.Item(f, "panArchivio"))
                    Assert.Empty(f.MdiChildren.OfType(Of frmDoc))
                    Assert.Single(f.MdiChildren.OfType(Of frmHome))
                    Dim oggetto As String = Nothing
                    MainWindow.Answering(Sub(frm)
                                             oggetto = CType(frm, frmPro).Oggetto & CType(frm, frmPro).Riga("GUID").ToString
                                             frm.DialogResult = DialogResult.Cancel
                                         End Sub, Sub() MainWindow.Click(f, "mnuUserProperties"))
                    Assert.Equal("Utente" & r2.UserGUID.ToString, oggetto, ignoreCase:=True)
                    ' a change that fails on the way (here in docking the new panels) is told, and the wait window goes
                    Dim guasto As WinMan.eInitDockPanelEventHandler = Sub() Throw New InvalidOperationException("pannelli non agganciati")
                    AddHandler WinMan.Current.eInitDockPanel, guasto
                    MainWindow.Answering(Sub(frm) If TypeOf frm Is frmLogin Then Accedi(frm, r1, "pwd"), Sub() MainWindow.Click(f, "mnuUserRelogin"))
                    RemoveHandler WinMan.Current.eInitDockPanel, guasto
                    Assert.Contains("pannelli non agganciati", BaseApp.Current.EventMan.LastText)
                    Assert.Empty(Application.OpenForms.OfType(Of frmLoadingWaitWin))
                End Sub)
    End Sub

    ''' <summary>
    ''' Help > Manuale PDF hands the manual, a file that is there, to the desktop's viewer (xdg-open: here a
    ''' recording one, first on the PATH).
    ''' </summary>
    <Fact>
    Public Sub PdfManualIsHandedToTheDesktopsViewer()
        Dim sCartella As String = Registratore("xdg-open")
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sCartella & ":" & sPath)
        Try
            Con(Nothing, Sub(f) MainWindow.Click(f, "mnuHelpPDF"))
            Dim sFile As String = Consegnato(sCartella)
            Assert.Equal(Application.StartupPath & "/Resources/Help/" & BaseApp.GetString("Help.pdf"), sFile)
            Assert.True(File.Exists(sFile))
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
            Directory.Delete(sCartella, True)
        End Try
    End Sub

End Class
