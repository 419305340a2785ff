Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Macchine

''' <summary>
''' The dock layout: written when the main window closes, brought back by Window ▸ Last session.
''' </summary>
Public Class LayoutTests

    <Fact>
    Public Sub LastSessionRestoresTheLayoutSavedAtClosing()
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "DockPanel.config"))
        Using f As mdiMain = MainWindow.Open()
            ' The archive panel is made a tabbed document from its own dock menu.
            Dim panArchivio As DockContent = CType(MainWindow.Item(f, "panArchivio"), DockContent)
            MainWindow.Click(panArchivio, "mnuTabbedDocument")
            HomeTests.Attendi(Function() panArchivio.DockState = DockState.Document)
            f.Close()
        End Using
        Using f As mdiMain = MainWindow.Open()
            Dim panArchivio As DockContent = CType(MainWindow.Item(f, "panArchivio"), DockContent)
            Assert.Equal(DockState.DockLeft, panArchivio.DockState)
            MainWindow.Click(f, "mnuWindowLastSession")
            HomeTests.Attendi(Function() panArchivio.DockState = DockState.Document)
            Assert.Contains(panArchivio, f.MdiChildren)
            Assert.Equal(DockState.DockLeft, CType(MainWindow.Item(f, "panNormativa"), DockContent).DockState)
            Assert.False(CType(MainWindow.Item(f, "panFileSharing"), DockContent).Visible)
            f.Close()
        End Using
    End Sub

End Class
