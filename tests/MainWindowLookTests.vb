Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.UI.EasyRender
Imports Jallavik.Framework.UI.Icons
Imports Jallavik.Framework.Users
Imports Jallavik.Framework.Wasabi
Imports Jallavik.Macchine

''' <summary>
''' The main window's look and services: themes, language, updates, licence, connection options.
''' </summary>
Public Class MainWindowLookTests

    ''' <summary>
    ''' These are the setting keys the tests write and then clear; the first is the user's theme and
    ''' the second the system user's editor switch.
    ''' </summary>
    Private Const TEMA As String = "CEM447.ThemeManager.Custom.Theme"
    Private Const EDITOR As String = "CEM446.ThemeManager.Editor.Abilita"

    <Fact>
    Public Sub ThemePickedIsTheUsersPreferenceAndCheckedInTheMenu()
        Using f As mdiMain = MainWindow.Open()
            Try
                MainWindow.Click(f, "mnuViewThemeDefault")
                ' Picking Default stores "Redmond2007" as the current user's theme setting.
                Assert.Equal("Redmond2007", clUtente.CurrentUser.Configurazione(TEMA))
                ' the editor, while allowed, opens from the menu
                MainWindow.Click(f, "mnuViewThemeEditor")
                ' Single requires exactly one editor form to be open after the click; it is closed
                ' before the next step.
                Application.OpenForms.OfType(Of frmEasyRenderEditor).Single.Close()
                clUtente.SystemUser.Configurazione(EDITOR) = "NO"
                ' The drop-down handler is called by name, so the checks and availability are
                ' worked out again after the editor is forbidden with "NO".
                MainWindow.Invoke(f, "mnuViewTheme_DropDownOpening", f, EventArgs.Empty)
                Assert.True(CType(MainWindow.Item(f, "mnuViewThemeDefault"), ToolStripMenuItem).Checked)
                Assert.False(CType(MainWindow.Item(f, "mnuViewThemeEditor"), ToolStripItem).Available)
            Finally
                ' The settings are cleared and the default theme is applied again even when an
                ' assertion fails, so later tests start from the defaults.
                clUtente.SystemUser.Configurazione(EDITOR) = String.Empty
                clUtente.CurrentUser.Configurazione(TEMA) = String.Empty
                BaseApp.Current.ThemeMan.DefaultTheme()
                f.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LanguageChosenChangesMessagesAndMenusAtTheNextStart()
        Using f As mdiMain = MainWindow.Open()
            Try
                MainWindow.Click(f, "mnuViewLocaleENG")
                Assert.Equal("en", BaseApp.Localisation)
                ' Choosing English sets Localisation to "en" at once and raises event 110.
                Assert.Equal(110, BaseApp.Current.EventMan.LastID)
                f.Close()
                ' TestApp.NewApp starts the application again, so the menus are built in the new
                ' language and "&View" shows.
                TestApp.NewApp()
                Using f2 As mdiMain = MainWindow.Open()
                    Assert.Equal("&View", CType(MainWindow.Item(f2, "mnuView"), ToolStripItem).Text)
                    MainWindow.Click(f2, "mnuLocaleITA")
                    ' The message about choosing Italian comes out in English, the language in use
                    ' until the next start.
                    Assert.StartsWith("The Italian", BaseApp.Current.EventMan.LastText)
                    f2.Close()
                End Using
            Finally
                ' Italian and a fresh application are restored even on failure, so later tests see
                ' Italian menus.
                BaseApp.Localisation = "it"
                TestApp.NewApp()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Help > About shows the about box over the main window with the program's two pictures (32 and 256 pixels)
    ''' and the product's address.
    ''' </summary>
    <Fact>
    Public Sub AboutShowsTheProductsPicturesAndAddress()
        Using f As mdiMain = MainWindow.Open()
            Dim sURL As String = Nothing, owner As Form = Nothing, iLati() As Integer = Nothing
            MainWindow.Answering(Sub(frm)
                                     sURL = CType(frm, frmAbout).URL
                                     owner = frm.Owner
                                     ' The widths of the small and large pictures are read in that
                                     ' order, which is the order 32 then 256 checked below.
                                     iLati = {"picPiccola", "picGrande"}.Select(Function(s) CType(MainWindow.Item(frm, s), PictureBox).Image.Width).ToArray
                                     frm.Close()
                                 End Sub, Sub() MainWindow.Click(f, "mnuHelpAbout"))
            Assert.Equal("http://www.productsite.example", sURL)
            Assert.Same(f, owner)
            Assert.Equal({32, 256}, iLati)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdatesDisabledAfterMessage309AndEnabledAgain()
        Using f As mdiMain = MainWindow.Open()
            Dim mnu As ToolStripMenuItem = CType(MainWindow.Item(f, "mnuDisableUpdate"), ToolStripMenuItem)
            Try
                ' AutoReply Yes answers the confirmation, so the first click goes ahead and turns
                ' the updates off.
                BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Yes
                MainWindow.Click(f, "mnuDisableUpdate")
                Assert.False(BaseApp.Current.AutoUpdateServiceEnabled)
                Assert.True(mnu.Checked)
                MainWindow.Click(f, "mnuDisableUpdate")
                ' The second click turns them back on, raises event 311 and clears the check.
                Assert.Equal(311, BaseApp.Current.EventMan.LastID)
                Assert.False(mnu.Checked)
            Finally
                ' The auto reply and the update service are reset on failure as well, since both
                ' are application-wide.
                BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Ok
                BaseApp.Current.AutoUpdateServiceEnabled = True
                f.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheckRefreshesTheStatusBarByNameAndDeleteEmptiesThePatchFolder()
        Using f As mdiMain = MainWindow.Open()
            Dim bar As ToolStripItem = CType(MainWindow.Item(f, "panProBar"), ToolStripItem)
            bar.Visible = True
            MainWindow.Click(f, "mnuCheckUpdate")
            ' Available is read instead of Visible because it reflects the item's own setting,
            ' whether or not its parent is shown.
            Assert.False(bar.Available)
            Dim sFile As String = IO.Path.Combine(BaseApp.Current.TasteSpicy.AutoUpdater.DefaultLocalFolder, "patch.zip")
            ' A file is written in the updater's local folder so that there is something for
            ' Delete update to remove.
            IO.File.WriteAllText(sFile, "x")
            MainWindow.Click(f, "mnuDelUpdate")
            Assert.False(IO.File.Exists(sFile))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub BuyIsRefusedAndStaysAndANewProductCodeIsCancelled()
        Using f As mdiMain = MainWindow.Open()
            MainWindow.Click(f, "buBuy")
            ' The refusal is raised as event 9901, and the button stays available afterwards.
            Assert.Equal(9901, BaseApp.Current.EventMan.LastID)
            Assert.True(CType(MainWindow.Item(f, "buBuy"), ToolStripItem).Available)
            Dim e As New RegisterNewProductWasabiCancelEventArgs With {.ProductCode = "X"}
            ' The handler is called by name with product code "X", and it has to set Cancel on the
            ' arguments it is given.
            MainWindow.Invoke(f, "TasteSpicy_RegisterNewProductWasabi", BaseApp.Current.TasteSpicy, e)
            Assert.True(e.Cancel)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub GraceDaysPictureTurnsRedInTheLastWeek()
        Using f As mdiMain = MainWindow.Open()
            Dim sInizio As String = FrameworkSettings.Default.DemoStartTimeStamp
            Try
                ' A trial starting today must give a picture without red pixels.
                FrameworkSettings.Default.DemoStartTimeStamp = Date.Today.ToString("yyyy-MM-dd")
                Dim bmp As Bitmap = CType(MainWindow.Invoke(f, "priGenerateGracePeriodDaysPicture"), Bitmap)
                Assert.False(Rosso(bmp))
                ' A start 25 days before today must give a 24×24 picture with red pixels.
                FrameworkSettings.Default.DemoStartTimeStamp = Date.Today.AddDays(-25).ToString("yyyy-MM-dd")
                bmp = CType(MainWindow.Invoke(f, "priGenerateGracePeriodDaysPicture"), Bitmap)
                Assert.Equal(New Size(24, 24), bmp.Size)
                Assert.True(Rosso(bmp))
            Finally
                FrameworkSettings.Default.DemoStartTimeStamp = sInizio
                f.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns True at the first strongly red pixel and False if there is none, including for an
    ''' empty bitmap. For example, pure red (255, 0, 0) matches, while white (255, 255, 255) fails
    ''' the green test.
    ''' </summary>
    Private Shared Function Rosso(ByVal bmp As Bitmap) As Boolean
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                Dim c As Color = bmp.GetPixel(x, y)
                If c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80 Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub ConnectionOptionsSavedAreReadAtTheNextStart()
        Const KEY As String = "Software\Jallavik\Connection"
        Dim k0 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(KEY)
        ' The existing values are copied before the test so that they can be written back
        ' afterwards; valori is Nothing when the key does not exist.
        Dim valori As Dictionary(Of String, Object) = If(k0 Is Nothing, Nothing, k0.GetValueNames.ToDictionary(Function(s) s, Function(s) k0.GetValue(s)))
        Using f As mdiMain = MainWindow.Open()
            Try
                MainWindow.Answering(Sub(frm)
                                         ' The first TextBox found in the depth-first walk is
                                         ' taken to be the server field.
                                         Dim txt As TextBox = Tutti(frm).OfType(Of TextBox).First()
                                         txt.Text = "LOCALHOST"
                                         ' The cast throws if the form's AcceptButton is not a
                                         ' Button.
                                         CType(frm.AcceptButton, Button).PerformClick()
                                     End Sub, Sub() MainWindow.Click(f, "mnuToolCnnOption"))
                ' A new ConnectionMan reads the server again, which proves the value was saved and
                ' not only held in the form.
                Assert.Equal("LOCALHOST", New ConnectionMan().Server)
            Finally
                ' the settings that were there are put back
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(KEY, False)
                ' When the key did not exist before, it stays deleted; passing False lets
                ' DeleteSubKeyTree skip a missing key without throwing.
                If valori IsNot Nothing Then
                    Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KEY)
                        For Each v As KeyValuePair(Of String, Object) In valori
                            k.SetValue(v.Key, v.Value)
                        Next
                    End Using
                End If
                f.Close()
            End Try
        End Using
    End Sub

    Private Shared Function Tutti(ByVal c As Control) As IEnumerable(Of Control)
        ' A lazy, depth-first, pre-order walk: each child is followed by all of its descendants.
        ' The container itself is not included.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Tutti(x)))
    End Function

    ''' <summary>
    ''' The user's name in the status bar shows his role's icon from the icon library (Up + the role in three
    ''' digits + ZZZ; the library's icons are alike here, so the operator's is made red for the test).
    ''' </summary>
    <Fact>
    Public Sub UserNameShowsTheRoleIcon()
        Dim u As clUtente = Utente(enRuoliUtente.Operator)
        Dim il As ImageList = absIconManager.Current.Library(enIconSize.Small16x16)
        ' The library's image under "Up002ZZZ" is swapped for a plain red 16×16 bitmap, and the
        ' original is kept so the Finally can put it back.
        Dim i As Integer = il.Images.IndexOfKey("Up002ZZZ")
        Dim prima As Image = il.Images(i)
        Dim bmp As New Bitmap(16, 16)
        Graphics.FromImage(bmp).Clear(Color.Red)
        il.Images(i) = bmp
        Try
            ' The assertion looks for red in panUtente's image, which is true only if the swapped
            ' library image is the one shown.
            Con(u, Sub(f) Assert.True(Rosso(CType(CType(MainWindow.Item(f, "panUtente"), ToolStripItem).Image, Bitmap))))
        Finally
            il.Images(i) = prima
        End Try
    End Sub

    <Fact>
    Public Sub AStartDateInTheFutureDoesNotLengthenTheTrial()
        Using f As mdiMain = MainWindow.Open()
            Dim sInizio As String = FrameworkSettings.Default.DemoStartTimeStamp
            Try
                FrameworkSettings.Default.DemoStartTimeStamp = Date.Today.ToString("yyyy-MM-dd")
                MainWindow.Click(f, "buBuy")
                ' The message text with today as the start date is kept for comparison.
                Dim sOggi As String = BaseApp.Current.EventMan.LastText
                FrameworkSettings.Default.DemoStartTimeStamp = Date.Today.AddDays(200).ToString("yyyy-MM-dd")
                MainWindow.Click(f, "buBuy")
                ' A start date 200 days in the future must give exactly the same message as a
                ' start date of today.
                Assert.Equal(sOggi, BaseApp.Current.EventMan.LastText)
            Finally
                FrameworkSettings.Default.DemoStartTimeStamp = sInizio
                f.Close()
            End Try
        End Using
    End Sub

End Class
