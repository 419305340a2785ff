Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Macchine

''' <summary>
''' The main window: its start, panels and layout.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub OpensWithPanelsDockedLeftAndHome()
        Using f As mdiMain = MainWindow.Open()
            For Each sPan As String In {"panArchivio", "panNormativa", "panCheckList"}
                Assert.Equal(DockState.DockLeft, CType(MainWindow.Item(f, sPan), DockContent).DockState)
            Next
            Assert.Contains(f.MdiChildren, Function(c) TypeOf c Is frmHome)
            f.Close()
        End Using
    End Sub

End Class
