Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Icons
Imports Jallavik.Framework.Users

Namespace My

    ' Eventi dell'applicazione: all'avvio crea l'applicazione del framework (connessione, lingua,
    ' licenza), le icone, e chiede l'accesso dell'utente; un accesso annullato chiude il programma.
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim app As New BaseApp()
            absIconManager.Current = New Jallavik.Macchine.Icons.clIconManager()

            Dim uMan As New UserMan()
            Dim oUtente As clUtente = Nothing
            If Not uMan.Init() OrElse Not uMan.Sync() Then
                BaseApp.Current.EventMan.Display()
                e.Cancel = True
                Return
            End If
            Do Until uMan.Login(oUtente)
                If uMan.LastError = 0 Then
                    e.Cancel = True
                    Return
                End If
                BaseApp.Current.EventMan.Display()
                uMan.LastError = 0
            Loop
            clUtente.CurrentUser = oUtente
            My.Settings.UtenteDS = oUtente.Campi("CI")
            ' il tema scelto dall'utente (altrimenti quello del framework) vale dall'avvio
            Dim sTema As String = oUtente.Configurazione("CEM447.ThemeManager.Custom.Theme")
            If String.IsNullOrEmpty(sTema) Then sTema = BaseApp.Current.ThemeMan.ThemeInSettings
            If Not String.IsNullOrEmpty(sTema) Then BaseApp.Current.ThemeMan.LoadTheme(sTema)

            Global.Jallavik.Framework.UI.SplashScreen.ShowSplash(My.Resources.CEM4v4s256)
        End Sub

    End Class

End Namespace
