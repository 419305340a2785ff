Imports Jallavik.Framework.App
Imports Jallavik.Macchine

Public Class LocaleTests

    <Fact>
    Public Sub EnglishTranslatesAndHiddenKeysFallBack()
        BaseApp.Localisation = "en"
        Try
            TestApp.NewApp()
            Assert.Equal("Loading the main window...", BaseApp.GetString("Caricamento finestra principale..."))
            Assert.Equal("nduja", Bridge.StyleSheet)
        Finally
            BaseApp.Localisation = "it"
            TestApp.NewApp()
        End Try
        Assert.Equal("Caricamento finestra principale...", BaseApp.GetString("Caricamento finestra principale..."))
    End Sub

End Class
