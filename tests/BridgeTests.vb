Imports Jallavik.Macchine

Public Class BridgeTests

    <Fact>
    Public Sub InfoIsTheHelpIcon()
        Dim img As Image = Bridge.Info
        Assert.NotNull(img)
        Assert.Equal(16, img.Width)
    End Sub

End Class
