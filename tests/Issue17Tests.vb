Imports System.Data.SqlClient
Imports System.IO
Imports Jallavik.Framework.App
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Ciclone.Data.Sql

''' <summary>
''' Issue 17, items 1-4: the import forms shown modally as File > Import shows them, the restore of a file
''' that is no backup, printing with no printer, a child's toolbar merged into the main bar.
''' </summary>
Public Class Issue17Tests

    ' ----- File > sMenu: the modal import form gets sFile and its OK from the message loop, as a click; the
    ' conflict dialog is answered eScelta (bSempre: "always"). Returns how many times it asked. -----
    Private Shared Function Importa(ByVal f As mdiMain, ByVal sMenu As String, ByVal sFile As String, ByVal eScelta As enUserFeedback, ByVal bSempre As Boolean, Optional ByVal gNorma As Guid = Nothing) As Integer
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
                                     CType(MainWindow.Item(frm, "txtFileName"), TextBox).Text = sFile
                                     CType(MainWindow.Item(frm, "InternalCommand"), DataObjectCommandImpExp).isCompress = True
                                     MainWindow.Invoke(frm, "priPreview")
                                     If TypeOf frm Is frmImportMacchina Then MainWindow.Click(frm, "buAll")
                                     If TypeOf frm Is frmImportNorma Then Seleziona(frm, gNorma)
                                     frm.BeginInvoke(New Action(Sub() CType(MainWindow.Item(frm, "buOk"), Button).PerformClick()))
                                 End If
                             End Sub, Sub() MainWindow.Click(f, sMenu))
        Return iDomande
    End Function

    ' ----- Selects the row of g in the form's grid -----
    Private Shared Sub Seleziona(ByVal frm As Form, ByVal g As Guid)
        Dim grd As Framework.UI.ucDataListView = CType(MainWindow.Item(frm, "grdPreview"), Framework.UI.ucDataListView)
        grd.SelectedIndex = Enumerable.Range(0, grd.Items.Count).First(Function(i)
                                                                          grd.SelectedIndex = i
                                                                          Return grd.SelectedGUID = g
                                                                      End Function)
    End Sub

    ' ----- The export form frm, shown, writes sFile (compressed) -----
    Private Shared Function Esporta(ByVal frm As Form, ByVal sFile As String) As String
        Using frm
            frm.Show()
            CType(MainWindow.Item(frm, "txtFileName"), TextBox).Text = sFile
            CType(MainWindow.Item(frm, "diaSave"), SaveFileDialog).FilterIndex = 1
            If TypeOf frm Is frmExportMacchina Then CType(MainWindow.Item(frm, "grdPreview"), Framework.UI.ucDataListView).CheckedAll()
            CType(MainWindow.Item(frm, "buOk"), Button).Enabled = True
            MainWindow.Click(frm, "buOk")
        End Using
        Return sFile
    End Function

    ''' <summary>
    ''' Item 1: File > Import of a machine, a collection, a standard over the rows already there: the conflict
    ''' dialog opens, "always" asks once, and skip, overwrite and new copy act on the database.
    ''' </summary>
    <Fact>
    Public Sub ImportShownModallyAsksAndActsOnTheConflicts()
        TestApp.Start()
        Dim sId As String = Guid.NewGuid.ToString("N")
        Dim gN As Guid = HomeTests.Norma("EN " & sId, "Prima")
        Dim sCartella As String = Path.GetTempPath
        HomeTests.Macchina("Pressa " & sId, "LAV")
        MainWindow.Sql("INSERT INTO norCartello (GUID, CI, DS) VALUES (@p0, @p1, 'Guanti')", Guid.NewGuid, "CAR " & sId)
        For Each g As Guid In {gN, Guid.NewGuid, Guid.NewGuid}
            If g <> gN Then MainWindow.Sql("INSERT INTO Requisito (GUID, GUIDP_Norma, CI) VALUES (@p0, @p1, @p0)", g, gN)
            MainWindow.Sql("INSERT INTO Statistiche (GUID, dtCreazione, dtModifica) VALUES (@p0, @p1, @p1)", g, New Date(2024, 1, 1))
        Next
        Dim sMacchina As String = Esporta(New frmExportMacchina, Path.Combine(sCartella, sId & "m.CEM"))
        Dim sRaccolta As String = Esporta(New frmExportRaccolta, Path.Combine(sCartella, sId & "r.CEM"))
        Dim sNorma As String = Path.Combine(sCartella, sId & "n.CEM")
        Using frm As New frmExportNorma
            frm.Show()
            CType(MainWindow.Item(frm, "txtFileName"), TextBox).Text = sNorma
            Seleziona(frm, gN)
            MainWindow.Click(frm, "buOk")
        End Using
        MainWindow.Sql("UPDATE Norma SET DS = 'Dopo' WHERE GUID = @p0", gN)
        Using f As mdiMain = MainWindow.Open()
            Assert.Equal(1, Importa(f, "mnuFileImportMacchina", sMacchina, enUserFeedback.eUserSkip, True))
            Assert.Equal(1, Importa(f, "mnuFileImportCollection", sRaccolta, enUserFeedback.eUserSkip, True))
            ' the standard and its two requirements
            Assert.Equal(3, Importa(f, "mnuFileImportNorma", sNorma, enUserFeedback.eUserSkip, False, gN))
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
    ''' Item 2: restoring a file that is no backup fails with the server's error (shown by the program as message 150),
    ''' and the database stays.
    ''' </summary>
    <Fact>
    Public Sub RestoreOfAFileThatIsNoBackupFailsAndTheDatabaseStays()
        TestApp.Start()
        Dim sFile As String = Path.GetTempFileName
        File.WriteAllText(sFile, "non sono un backup")
        Dim iGUID As Integer = CInt(MainWindow.Scalar("SELECT COUNT(*) FROM fraGlobalGUID"))
        Try
            Assert.Throws(Of SqlException)(Function() New clRANU().RestoreDatabase(sFile))
            Assert.Equal(iGUID, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM fraGlobalGUID")))
        Finally
            File.Delete(sFile)
        End Try
    End Sub

    ''' <summary>
    ''' Item 3: Print from a machine's home with no printer installed: the report manager reports the failure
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

    ''' <summary>
    ''' Item 4: the active document's barMain items are in the main bar, and leave it when another document
    ''' is active (opened, or brought forward from the Finestra menu) or none is.
    ''' </summary>
    <Fact>
    Public Sub ActiveChildToolbarIsMergedIntoTheMainBar()
        PanelTests.Seed()
        Using f As mdiMain = MainWindow.Open()
            Dim bar As ToolStrip = CType(MainWindow.Item(f, "barMain"), ToolStrip)
            Dim home As frmHome = f.MdiChildren.OfType(Of frmHome).Single
            Dim tbr As ToolStripItem = CType(MainWindow.Item(home, "tbrPrint"), ToolStripItem)
            Assert.Contains(tbr, bar.Items.Cast(Of ToolStripItem))
            f.GoHomeMacchina(PanelTests.gMac)
            Application.DoEvents()
            Assert.DoesNotContain(tbr, bar.Items.Cast(Of ToolStripItem))
            CType(MainWindow.Item(f, "mnuWindow"), ToolStripMenuItem).DropDownItems.OfType(Of ToolStripMenuItem).Last(Function(v) v.Text.EndsWith(home.Text)).PerformClick()
            Application.DoEvents()
            Assert.Contains(tbr, bar.Items.Cast(Of ToolStripItem))
            f.MdiChildren.OfType(Of frmHomeMacchina).Single.Close()
            home.Close()
            Assert.DoesNotContain(tbr, bar.Items.Cast(Of ToolStripItem))
            f.Close()
        End Using
    End Sub

End Class
