Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' Issue 16, items 6 to 9: new records placed under their parent, about:config rows, a user's own role and the
''' document grids, tried from the main window as the program joins its forms.
''' </summary>
Public Class Issue16FormsTests

    ' ----- The modal form that opens during azione gets risposta once -----
    Private Shared Sub Rispondi(ByVal risposta As Action(Of Form), ByVal azione As Action)
        MainWindow.Answering(Sub(frm)
                                 If frm.Tag IsNot Nothing Then Return
                                 frm.Tag = True
                                 risposta(frm)
                             End Sub, azione)
    End Sub

    ''' <summary>
    ''' File ▸ New ▸ Macchina gives no parent: the machine's project is picked in the form, and the machine is saved
    ''' under it and shown in the archive tree.
    ''' </summary>
    <Fact>
    Public Sub NewMachineFromTheMainMenuIsPlacedUnderThePickedProject()
        Dim gAzienda As Guid = Guid.NewGuid, gProgetto As Guid = Guid.NewGuid
        Dim sCI As String = "MAC " & gProgetto.ToString
        Con(Utente(enRuoliUtente.Administrator), Sub(f)
                                                     MainWindow.Sql("INSERT INTO Azienda (GUID, RagioneSociale) VALUES (@p0, 'Az'); INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Azienda')", gAzienda)
                                                     MainWindow.Sql("INSERT INTO Progetto (GUID, GUIDP_Azienda, CI, flLinea) VALUES (@p0, @p1, @p2, 0); INSERT INTO Statistiche (GUID, Tabella) VALUES (@p0, 'Progetto')", gProgetto, gAzienda, "PRJ " & gProgetto.ToString)
                                                     Rispondi(Sub(frm)
                                                                  Dim cbo As ComboBox = CType(frm.Controls.Find("txtGUIDP_Progetto", True).Single, ComboBox)
                                                                  cbo.SelectedItem = cbo.Items.OfType(Of DataRowView).Single(Function(r) r("GUID").Equals(gProgetto))
                                                                  frm.Controls.Find("txtCI", True)(0).Text = sCI
                                                                  CType(frm.AcceptButton, Button).PerformClick()
                                                              End Sub, Sub() MainWindow.Click(f, "mnuNewMacchina"))
                                                     Assert.Equal(1, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM Macchina WHERE CI = @p0 AND GUIDP_Progetto = @p1", sCI, gProgetto)))
                                                 End Sub)
    End Sub

    ''' <summary>
    ''' A setting added in about:config (typed by a Root user) is his: CEM464.ExpImp.System.Config = ALL shows
    ''' File ▸ Test import at his next start.
    ''' </summary>
    <Fact>
    Public Sub AboutConfigSettingIsTheUsersOwnAndShowsTestImportAtTheNextStart()
        Dim u As clUtente = Utente(enRuoliUtente.Root)
        Con(u, Sub(f)
                   f.Search("about:config")
                   Dim frm As frmDoc = f.MdiChildren.OfType(Of frmDoc)().Single(Function(d) d.Oggetto = "UtenteConfigurazione")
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
        Con(ancora, Sub(f) Assert.True(CType(MainWindow.Item(f, "mnuFileTestImport"), ToolStripItem).Available))
    End Sub

    ''' <summary>
    ''' An operator (the users list refuses him) opens his own properties from the status bar: his role is not his
    ''' to change.
    ''' </summary>
    <Fact>
    Public Sub OperatorCannotChangeHisOwnRole()
        Dim u As clUtente = Utente(enRuoliUtente.Operator)
        Con(u, Sub(f)
                   Rispondi(Sub(frm)
                                Dim txt As Control = frm.Controls.Find("txtRuolo", True).Single
                                If txt.Enabled Then txt.Text = "5"
                                CType(frm.AcceptButton, Button).PerformClick()
                            End Sub, Sub() MainWindow.Click(f, "mnuUserProperties"))
               End Sub)
        Assert.Equal(CInt(enRuoliUtente.Operator), CInt(MainWindow.Scalar("SELECT Ruolo FROM Utente WHERE GUID = @p0", u.UserGUID)))
    End Sub

    ''' <summary>
    ''' Strumenti ▸ Pericoli, with a hazard already there: twice a hazard is typed into the grid's new row (click, F2,
    ''' text, Tab) and saved with File ▸ Save all; both are saved, and no empty row.
    ''' </summary>
    <Fact>
    Public Sub HazardsTypedIntoTheGridsNewRowAreSavedOneAfterTheOther()
        Dim sCI() As String = {"PA " & Guid.NewGuid.ToString, "PB " & Guid.NewGuid.ToString}
        Con(Utente(enRuoliUtente.Administrator), Sub(f)
                                                     MainWindow.Sql("INSERT INTO norPericolo (GUID, CI, DS) VALUES (@p0, 'P0', 'già presente')", Guid.NewGuid)
                                                     MainWindow.Click(f, "mnuToolManPericoli")
                                                     Dim frm As frmDoc = f.MdiChildren.OfType(Of frmDoc)().Single(Function(d) d.Oggetto = "norPericolo")
                                                     For Each s As String In sCI
                                                         Dim grd As DataGridView = CType(MainWindow.Item(frm, "grdRighe"), DataGridView)
                                                         Dim r As Rectangle = grd.GetCellDisplayRectangle(grd.Columns("CI").Index, grd.NewRowIndex, False)
                                                         MainWindow.Invoke(grd, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + 5, 0))
                                                         MainWindow.Invoke(grd, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + 5, 0))
                                                         Application.DoEvents()
                                                         grd = CType(MainWindow.Item(frm, "grdRighe"), DataGridView)
                                                         MainWindow.Invoke(grd, "ProcessDataGridViewKey", New KeyEventArgs(Keys.F2))
                                                         grd.EditingControl.Text = s
                                                         MainWindow.Invoke(grd, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Tab))
                                                         MainWindow.Click(f, "mnuFileSaveAll")
                                                     Next
                                                 End Sub)
        For Each s As String In sCI
            Assert.Equal(1, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM norPericolo WHERE CI = @p0", s)))
        Next
        Assert.Equal(0, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM norPericolo WHERE CI IS NULL AND DS IS NULL")))
    End Sub

End Class
