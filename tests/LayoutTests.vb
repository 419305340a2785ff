Imports System.Reflection
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' The dock layout: written when the main window closes, brought back by Window ▸ Last session.
''' </summary>
Public Class LayoutTests

    <Fact>
    Public Sub LastSessionRestoresTheLayoutSavedAtClosing()
        StaccaFinestreChiuse()
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "DockPanel.config"))
        Using f As mdiMain = MainWindow.Open()
            ' The archive panel is made a tabbed document from its own dock menu.
            MainWindow.Click(CType(MainWindow.Item(f, "panArchivio"), Form), "mnuTabbedDocument")
            f.Close()
        End Using
        StaccaFinestreChiuse()
        Using f As mdiMain = MainWindow.Open()
            Dim panArchivio As DockContent = CType(MainWindow.Item(f, "panArchivio"), DockContent)
            Assert.Equal(DockState.DockLeft, panArchivio.DockState)
            MainWindow.Click(f, "mnuWindowLastSession")
            Assert.Equal(DockState.Document, panArchivio.DockState)
            Assert.Contains(panArchivio, f.MdiChildren)
            Assert.Equal(DockState.DockLeft, CType(MainWindow.Item(f, "panNormativa"), DockContent).DockState)
            Assert.False(CType(MainWindow.Item(f, "panFileSharing"), DockContent).Visible)
            f.Close()
        End Using
        StaccaFinestreChiuse()
    End Sub

    ''' <summary>
    ''' A closed main window leaves its handlers on the WinMan singleton (the program has one main window a run):
    ''' they are taken off, so that the next main window of this test process docks its own panels only.
    ''' </summary>
    Private Shared Sub StaccaFinestreChiuse()
        For Each sCampo As String In {"eInitDockPanelEvent", "eLoadDockPanelEvent", "eResetDockPanelEvent"}
            Dim fi As FieldInfo = GetType(WinMan).GetField(sCampo, BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim d As [Delegate] = CType(fi.GetValue(WinMan.Current), [Delegate])
            If d Is Nothing Then Continue For
            For Each h As [Delegate] In d.GetInvocationList()
                If TypeOf h.Target Is Form AndAlso DirectCast(h.Target, Form).IsDisposed Then d = [Delegate].Remove(d, h)
            Next
            fi.SetValue(WinMan.Current, d)
        Next
    End Sub

End Class
