Imports System.IO
Imports Aga.Controls.Tree
Imports Jallavik.Framework.App
Imports Jallavik.Macchine.Core.Files.Sharing
Imports Jallavik.Macchine.Core.UI.Tree

''' <summary>
''' Issue 17, items 5 to 9: file-sharing copies, trial days, a company's [+], a document brought
''' forward, the PDF manual.
''' </summary>
Public Class Issue17bTests

    <Fact>
    Public Sub ACompletedCopyIsNotCopiedBackAtTheNextSynchronisation()
        TestApp.Start()
        Dim sLoc As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N")), sCond As String = sLoc & "c"
        Directory.CreateDirectory(sCond)
        Directory.CreateDirectory(sLoc)
        File.WriteAllText(Path.Combine(sLoc, "scheda.txt"), "x")
        File.SetLastWriteTimeUtc(Path.Combine(sLoc, "scheda.txt"), Date.UtcNow.AddDays(-3))
        Dim traffic As clFileSharingTraffic = clFileSharingConnectionManager.Traffic
        Dim righe = Function() traffic.DataSource.Tables("Traffic").Select("Origine LIKE '" & sLoc & "%'").Length
        traffic.Sincronizza(sLoc, sCond)
        traffic.Avanza()
        Assert.Equal(1, righe())
        Assert.Equal(File.GetLastWriteTimeUtc(Path.Combine(sLoc, "scheda.txt")), File.GetLastWriteTimeUtc(Path.Combine(sCond, "scheda.txt")))
        traffic.Sincronizza(sLoc, sCond)
        Assert.Equal(1, righe())
    End Sub

    <Fact>
    Public Sub AStartDateInTheFutureDoesNotLengthenTheTrial()
        Using f As mdiMain = MainWindow.Open()
            Dim sInizio As String = FrameworkSettings.Default.DemoStartTimeStamp
            Try
                FrameworkSettings.Default.DemoStartTimeStamp = Date.Today.ToString("yyyy-MM-dd")
                MainWindow.Click(f, "buBuy")
                Dim sOggi As String = BaseApp.Current.EventMan.LastText
                FrameworkSettings.Default.DemoStartTimeStamp = Date.Today.AddDays(200).ToString("yyyy-MM-dd")
                MainWindow.Click(f, "buBuy")
                Assert.Equal(sOggi, BaseApp.Current.EventMan.LastText)
            Finally
                FrameworkSettings.Default.DemoStartTimeStamp = sInizio
                f.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ACompanyShowsItsPlusAfterItsFirstProject()
        PanelTests.Seed()
        Dim gAz As Guid = Guid.NewGuid
        PanelTests.Riga("Azienda", "GUID, RagioneSociale", gAz, "!Issue17 Gamma")
        Dim frm As New frmArchivio
        frm.Show()
        Dim tv As TreeViewAdv = CType(PanelTests.Ctl(frm, "tvStruttura"), TreeViewAdv)
        Dim az As TreeNodeAdv = tv.Root.Children.First(Function(c) CType(c.Tag, BaseNode).GUID = gAz)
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
                tv.SelectedNode = Nothing
                ' the machine's home brought forward from the Finestra menu
                Dim home As Form = f.MdiChildren.OfType(Of frmHomeMacchina).First
                CType(MainWindow.Item(f, "mnuWindow"), ToolStripMenuItem).DropDownItems.OfType(Of ToolStripMenuItem).Last(Function(v) v.Text.EndsWith(home.Text)).PerformClick()
                Assert.Same(home, f.ActiveMdiChild)
                Assert.Equal(PanelTests.gMac, CType(tv.SelectedNode.Tag, BaseNode).GUID)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ThePdfManualIsAFileThatExists()
        Using f As mdiMain = MainWindow.Open()
            MainWindow.Click(f, "mnuHelpPDF")
            f.Close()
        End Using
        Assert.DoesNotContain(New ComponentModel.Win32Exception(2).Message, BaseApp.Current.EventMan.LastText)
        ' the file handed to the desktop's viewer
        Assert.True(IO.File.Exists(Application.StartupPath & "/Resources/Help/" & BaseApp.GetString("Help.pdf")))
    End Sub

End Class
