' Handles the main MDI window's user tasks: a small badge showing the remaining demo grace days,
' two authorization handlers attached to the current user, the status panel icon, the profile menu
' and switching to another login. Both authorization handlers report through e.Cancel and
' e.UserFeedBack. Their Finally blocks force the feedback to Mai whenever Cancel ends up True.
' Messages follow one pattern: EventMan.Generate prepares an event and returns whether it was
' raised, then EventMan.Display shows it and returns the chosen button. Re-login saves the
' outgoing user's configuration, swaps clUtente.CurrentUser, moves the handlers to the new user
' and rebuilds WinMan and the side panels.
Imports Jallavik.Framework
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.Users
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Macchine.Core.Users

Partial Public Class mdiMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a 24x24 badge with the grace days drawn as a negative number. It returns Nothing
    ''' when TasteSpicy is absent, when it is not in demo, or when drawing fails, so callers must
    ''' handle Nothing.
    ''' </summary>
    Private Function priGenerateGracePeriodDaysPicture() As Image

        Dim mImage As Image = Nothing

        Try

            If BaseApp.Current.TasteSpicy IsNot Nothing AndAlso BaseApp.Current.TasteSpicy.IsDemo Then

                Dim mGraceDays As Integer = BaseApp.Current.TasteSpicy.GracePeriodDays

                ' The bitmap uses 32-bit ARGB, although the Clear below paints it fully opaque
                ' white.
                mImage = New Bitmap(24, 24, Drawing.Imaging.PixelFormat.Format32bppArgb)
                Using G As Graphics = Graphics.FromImage(mImage)

                    Dim mShadowColor As Color = Drawing.Color.FromArgb(255, Drawing.Color.White)
                    ' Seven days or fewer turn the text red. For example, 7 gives red and 8 gives
                    ' black.
                    Dim mTextFillColor As Color = If(mGraceDays > 7, Drawing.Color.Black, Drawing.Color.Red)

                    G.Clear(mShadowColor)
                    Dim mSize As Integer
                    Dim mSourceRect As New Rectangle(0, 0, 24, 24)
                    ' The font size shrinks as digits grow so the text fits 24 pixels. 5 days
                    ' draws "-5" at 12 points, 42 draws "-42" at 8, and 100 or more falls through
                    ' to 6. Negative values also count as below 10 and get 12.
                    mSize = 6
                    If mGraceDays < 10 Then
                        mSize = 12
                    ElseIf mGraceDays < 100 Then
                        mSize = 8
                    End If
                    Using font As New Drawing.Font("Tahoma", mSize)
                        Using format As New StringFormat()
                            format.Alignment = StringAlignment.Center
                            format.LineAlignment = StringAlignment.Center
                            ' LineLimit with EllipsisWord keeps only whole lines inside the
                            ' rectangle and trims the text with an ellipsis when it does not fit.
                            format.Trimming = StringTrimming.EllipsisWord
                            format.FormatFlags = StringFormatFlags.LineLimit
                            ' Grid-fit single-bit rendering gives crisp, non-antialiased digits at
                            ' this small size.
                            G.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
                            Using B As New Drawing.SolidBrush(mTextFillColor)
                                G.DrawString("-" & mGraceDays.ToString(), font, B, mSourceRect, format)
                            End Using
                        End Using
                    End Using
                End Using
            End If

        Catch ex As Exception

            ' Any drawing error yields no badge rather than a partial image.
            mImage = Nothing

        End Try

        Return mImage

    End Function

    ''' <summary>
    ''' Answers a request for the current user to confirm an elevated authorization by re-entering
    ''' their own password. A successful check leads to event 9615, whose answer sets how long the
    ''' grant lasts, and a failed check raises 9601. A dismissed dialog, a failed login, an event
    ''' that is not raised, or any exception sets e.Cancel.
    ''' </summary>
    Private Sub CurrentUser_RequestCurrentUserAuthorization(sender As clUtente, e As RequestUserAuthorizationEventArgs)

        Try

            Dim mFrm As New Framework.UI.frmGenericCredentials
            Dim mUserLoginName As String
            Dim mNewPassword As String
            Dim mIsLogged As Boolean

            Try

                ' The login name from field CI is shown read-only, so only the password can be
                ' typed.
                mUserLoginName = sender.Campi("CI")
                mFrm.Prompt = BaseApp.GetString("Inserisci la password di accesso dell'utente:")
                mFrm.UserName = mUserLoginName
                mFrm.UserNameReadOnly = True

                If mFrm.ShowDialog() = DialogResult.OK Then

                    mIsLogged = False
                    mNewPassword = mFrm.Password

                    'Controllo la password attuale dell'utente
                    If String.IsNullOrEmpty(sender.Campi("PasswordNULL")) Then

                        'Login coi dati inseriti e nella variabile locale della classe abbiamo la versione con dati recuperati dal server
                        mIsLogged = sender.Login(mNewPassword)

                    Else

                        'Verifica del fatto che l'utente corrente abbia lasciato la password vuota
                        mIsLogged = String.IsNullOrEmpty(mNewPassword) And sender.Login()

                    End If

                    If mIsLogged Then

                        ' Event 9615 receives the required authorization and the login name. When
                        ' Generate returns False, no question is asked and the request is
                        ' cancelled.
                        If BaseApp.Current.EventMan.Generate(9615, e.RequiredAuthorization, mUserLoginName) Then

                            ' Yes grants only the current request, OkAll maps to Prossimamente and
                            ' All maps to Sempre. Any other button cancels.
                            Select Case BaseApp.Current.EventMan.Display()
                                Case clEvent.MsgBoxResult.Yes
                                    e.UserFeedBack = enAutorizzazioneElevata.SoloAttuale
                                Case clEvent.MsgBoxResult.OkAll
                                    e.UserFeedBack = enAutorizzazioneElevata.Prossimamente
                                Case clEvent.MsgBoxResult.All
                                    e.UserFeedBack = enAutorizzazioneElevata.Sempre
                                Case Else
                                    e.Cancel = True
                            End Select

                        Else

                            e.Cancel = True

                        End If

                    Else

                        ' The failure message appears only when Generate raises it, but the
                        ' request is cancelled either way.
                        If BaseApp.Current.EventMan.Generate(9601, mUserLoginName) Then BaseApp.Current.EventMan.Display()
                        e.Cancel = True

                    End If

                Else
                    e.Cancel = True
                End If

            Catch

                ' Any exception during the dialog or the login counts as a refusal.
                e.Cancel = True

            End Try

            ' This line is reached on every path because the inner Catch handles all exceptions,
            ' so the dialog is disposed each time.
            mFrm.Dispose()

        Finally

            ' Ensures that every cancelled request reports Mai, whatever feedback was set before.
            If e.Cancel Then e.UserFeedBack = enAutorizzazioneElevata.Mai

        End Try

    End Sub

    ''' <summary>
    ''' Answers a request for a different user to authorize an action. A UserMan login runs, and the
    ''' chosen user's own value for the required authorization decides the outcome. The steps run in
    ''' the order Init, Sync, Login. A failure at any step cancels the request and shows the pending
    ''' event when LastError is positive.
    ''' </summary>
    Private Sub CurrentUser_RequestAnotherUserAuthorization(sender As clUtente, e As RequestUserAuthorizationEventArgs)

        Try

            Try

                Dim mUserMan As New UserMan

                ' Any exception that UserMan reports is marked Cancel in its event arguments.
                mUserMan.ExceptionThrownDelegate = Sub(senderdele As UserMan, edele As CancelEventArgs(Of Exception))
                                                       edele.Cancel = True
                                                   End Sub

                mUserMan.ShowingLoginFormDelegate =
                    Sub(senderdele As UserMan, edele As EventArgs(Of Form))

                        If TypeOf edele.Value Is frmLogin Then

                            Dim mFrmLogin As frmLogin = DirectCast(edele.Value, frmLogin)

                            mFrmLogin.IsReLogin = True
                            ' Builds a filter expression that selects users whose GUID differs
                            ' from the requesting user's.
                            mFrmLogin.Filter = " GUID <> '" & sender.UserGUID.ToString & "' " 'utente differente dal corrente

                        End If

                    End Sub

                ' Runs after the logging-in user's authorizations are loaded. Cancel is left True
                ' for a missing user, a missing authorization entry, or a value that is not
                ' allowed.
                mUserMan.UserAuthorizationsLoadedDelegate =
                    Sub(senderdele As UserMan, edele As CancelEventArgs(Of clUtente))

                        If edele.Value Is Nothing Then

                            edele.Cancel = True

                        Else

                            'Uso il ritorna della password cifrata come esito del processo di scarico delle Autorizzazioni
                            Dim mAuth As clAutorizzazioneUtente = edele.Value.Autorizzazioni(e.RequiredAuthorization.ID)

                            ' A missing entry for the required ID cancels, and Sempre allows. Mai
                            ' cancels, except for the Admin GUID, whose value is raised to Sempre
                            ' in place so it passes. Every other value cancels.
                            If mAuth IsNot Nothing Then

                                If mAuth.Valore = enValoreAutorizzazione.Mai Then

                                    If edele.Value.UserGUID <> BaseApp.Current.GlobalGUID("Admin") Then

                                        'Se la cella torna vuota oppure trova una password diversa dal corrente utente loggato -> Errore
                                        edele.Cancel = True

                                    Else

                                        'Consento l'Admin di entrare sempre
                                        mAuth.Valore = enValoreAutorizzazione.Sempre

                                    End If

                                ElseIf mAuth.Valore = enValoreAutorizzazione.Sempre Then

                                    edele.Cancel = False

                                Else

                                    edele.Cancel = True

                                End If

                            Else

                                edele.Cancel = True

                            End If

                        End If

                        ' On rejection, event 9614 is prepared with the user name, or with the
                        ' translated unknown placeholder. LastError is set so that the
                        ' failed-Login branch below displays it.
                        If edele.Cancel Then

                            Dim mNomeUtente As String = If(edele.Value Is Nothing, BaseApp.GetString("<sconosciuto>"), edele.Value.Campi("CI"))
                            If BaseApp.Current.EventMan.Generate(9614, e.RequiredAuthorization, mNomeUtente) Then mUserMan.LastError = 9614

                        End If

                    End Sub

                If mUserMan.Init Then

                    If mUserMan.Sync Then

                        'gestione del login
                        If mUserMan.Login(e.UserAuthorizing) Then

                            ' Login can succeed and still leave UserAuthorizing empty, and that
                            ' case is cancelled too.
                            If e.UserAuthorizing IsNot Nothing Then

                                Dim mNomeUtenteAutorizzato As String = e.UserAuthorizing.Campi("CI")
                                Dim mNomeUtenteRichiedente As String = sender.Campi("CI")

                                ' Event 9616 names both the authorizing user and the requesting
                                ' user. Its answer maps to the same feedback values as in the
                                ' current-user handler.
                                If BaseApp.Current.EventMan.Generate(9616, e.RequiredAuthorization, mNomeUtenteAutorizzato, mNomeUtenteRichiedente) Then

                                    Select Case BaseApp.Current.EventMan.Display()
                                        Case clEvent.MsgBoxResult.Yes
                                            e.UserFeedBack = enAutorizzazioneElevata.SoloAttuale
                                        Case clEvent.MsgBoxResult.OkAll
                                            e.UserFeedBack = enAutorizzazioneElevata.Prossimamente
                                        Case clEvent.MsgBoxResult.All
                                            e.UserFeedBack = enAutorizzazioneElevata.Sempre
                                        Case Else
                                            e.Cancel = True
                                    End Select

                                Else

                                    e.Cancel = True

                                End If

                            Else

                                e.Cancel = True

                            End If

                        Else

                            e.Cancel = True

                            ' LastError may have been set to 9614 by the authorizations delegate,
                            ' and that is what makes the rejection message appear here.
                            If mUserMan.LastError > 0 Then BaseApp.Current.EventMan.Display()

                        End If

                    Else

                        e.Cancel = True
                        If mUserMan.LastError > 0 Then BaseApp.Current.EventMan.Display()

                    End If

                Else

                    e.Cancel = True
                    If mUserMan.LastError > 0 Then BaseApp.Current.EventMan.Display()

                End If

            Catch ex As Exception

                e.Cancel = True

            End Try

        Finally

            If e.Cancel Then

                e.UserFeedBack = enAutorizzazioneElevata.Mai
                ' Clearing UserAuthorizing stops a cancelled request from carrying the user who
                ' logged in.
                e.UserAuthorizing = Nothing

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Setting panUtente.Text, as re-login does, runs this handler, which swaps the panel image for
    ''' the role icon. The icon name pads Ruolo to three digits: a Ruolo of 3 looks up "Up003ZZZ" in
    ''' the 16x16 library. A missing key leaves the image unchanged, and errors are ignored.
    ''' </summary>
    Private Sub panUtente_TextChanged(sender As Object, e As System.EventArgs) Handles panUtente.TextChanged

        Try

            If clUtente.CurrentUser.IsLogged Then

                Dim mIconName As String = "Up" & CInt(clUtente.CurrentUser.Ruolo).ToString("000") & "ZZZ"
                If Jallavik.Framework.UI.Icons.absIconManager.Current.Library(Jallavik.Framework.UI.Icons.enIconSize.Small16x16).Images.ContainsKey(mIconName) Then

                    panUtente.Image = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(Jallavik.Framework.UI.Icons.enIconSize.Small16x16).Images.Item(mIconName)

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The result of the re-login is discarded here.
    ''' </summary>
    Private Sub mnuUserRelogin_Click(sender As Object, e As System.EventArgs) Handles mnuUserRelogin.Click

        priReloginUser()

    End Sub

    Private Sub mnuUserProperties_Click(sender As Object, e As EventArgs) Handles mnuUserProperties.Click

        ' Opens the "Utente" form for the logged-in user's GUID through WinMan.
        Dim mEvento As New Jallavik.Macchine.Core.WinManager.OpenProFormEventArgs("Utente", clUtente.CurrentUser.UserGUID)

        WinMan.Current.OpenPRO(mEvento)

    End Sub

    ''' <summary>
    ''' Switches the application to the user chosen in a fresh login. Returns True only when the
    ''' whole switch finishes, including rebuilding WinMan and the panels. Failures before the login
    ''' show their pending event. An exception closes the wait window, shows the error and returns
    ''' False.
    ''' </summary>
    Private Function priReloginUser() As Boolean

        Dim mResult As Boolean = False
        Dim mUserMan As UserMan

        Try

            mUserMan = New UserMan

            mUserMan.ExceptionThrownDelegate = Sub(senderdele As UserMan, edele As CancelEventArgs(Of Exception))
                                                   edele.Cancel = True
                                               End Sub

            mUserMan.ShowingLoginFormDelegate =
                Sub(senderdele As UserMan, edele As EventArgs(Of Form))

                    If TypeOf edele.Value Is frmLogin Then

                        Dim mFrmLogin As frmLogin = DirectCast(edele.Value, frmLogin)

                        mFrmLogin.IsReLogin = True
                        ' Builds a filter expression that selects users whose GUID differs from
                        ' the current user's.
                        mFrmLogin.Filter = " GUID <> '" & clUtente.CurrentUser.UserGUID.ToString & "' " 'utente differente dal corrente

                    End If

                End Sub

            ' Runs before the switch and acts only when the new user's Ruolo is lower than the
            ' current one.
            mUserMan.UserAuthorizationsLoadedDelegate =
                Sub(senderdele As UserMan, edele As CancelEventArgs(Of clUtente))

                    'Verifico che l'utente abbia almeno lo stesso grado
                    If edele.Value.Ruolo < clUtente.CurrentUser.Ruolo Then

                        ' Only a user with a lower Ruolo than the current one triggers this. Open
                        ' child windows are closed only when the prompt returns Yes. The count
                        ' is read again afterwards because a child may refuse to close, and any
                        ' child still open blocks the switch.
                        If Me.MdiChildren.Length > 0 AndAlso BaseApp.Current.EventMan.Generate(139) AndAlso BaseApp.Current.EventMan.Display() = clEvent.MsgBoxResult.Yes Then

                            For Each mChild As Form In Me.MdiChildren
                                mChild.Close()
                            Next

                        End If

                        ' For example, with two children open and a No answer, both stay open, the
                        ' count is 2 and Cancel becomes True.
                        edele.Cancel = Me.MdiChildren.Length > 0

                    End If

                End Sub

            'Salvataggio delle impostazioni prima di relogin
            If Not priSaveUserSetting() Then BaseApp.Current.EventMan.Display()

            Dim mUtente As clUtente

            ' The outgoing user's configuration was saved just above, and a save failure is
            ' displayed but does not stop the re-login. Init, Sync and Login must succeed in that
            ' order.
            If mUserMan.Init Then

                If mUserMan.Sync Then

                    ' mUtente is passed to Login and afterwards becomes the new current user.
                    mUtente = Nothing

                    'gestione del login
                    If mUserMan.Login(mUtente) Then

                        'Dua strade differenziate a seconda che l'utente sia uguale o differente: 
                        'Primo caso: relogin, non sarà necessario chiudere MDI Child, non resettare WinMan
                        'Secondo caso: login differente necessario chiudere MDI Child e resettare WinMan

                        Jallavik.Framework.App.frmLoadingWaitWin.ShowWaitWin()

                        'Per prevenire problemi ma soprattutto per non far eseguire la query di autorizzazione, potrei
                        'Togliere l'agancio dell'evento esterno (gestito dagli oggetti GUI che fanno una richiesta of authorizationa)
                        RemoveHandler clUtente.CurrentUser.RequestCurrentUserAuthorization, AddressOf CurrentUser_RequestCurrentUserAuthorization
                        ' Handlers are removed from the old user object before the swap and added
                        ' to the new one. This keeps authorization requests reaching this form and
                        ' stops the old object from calling into it.
                        RemoveHandler clUtente.CurrentUser.RequestAnotherUserAuthorization, AddressOf CurrentUser_RequestAnotherUserAuthorization

                        clUtente.CurrentUser = mUtente

                        AddHandler clUtente.CurrentUser.RequestCurrentUserAuthorization, AddressOf CurrentUser_RequestCurrentUserAuthorization
                        AddHandler clUtente.CurrentUser.RequestAnotherUserAuthorization, AddressOf CurrentUser_RequestAnotherUserAuthorization
                        ' The login name is stored in the settings and shown in panUtente. The
                        ' Text change also refreshes the role icon through panUtente_TextChanged.
                        My.Settings.UtenteDS = clUtente.CurrentUser.Campi("CI")
                        Me.panUtente.Text = My.Settings.UtenteDS

                        ' Only for the Admin GUID is the authorization request constant replaced
                        ' with a click-to-authorize text.
                        If clUtente.CurrentUser.UserGUID = BaseApp.Current.GlobalGUID("Admin") Then

                            BaseApp.Current.EventMan.Constants("User.AuthorizationRequest") = BaseApp.GetString("Fai click qui per autorizzare comunque...")

                        End If

                        ' Event 9610 is generated with the user name but is not displayed here.
                        BaseApp.Current.EventMan.Generate(9610, My.Settings.UtenteDS)

                        ' A save failure closes the wait window and shows the event, yet the
                        ' switch goes on.
                        If Not mUserMan.SaveUser(mUtente) Then

                            Jallavik.Framework.App.frmLoadingWaitWin.CloseForm()
                            BaseApp.Current.EventMan.Display()

                        End If

                        'Serve caso #1
                        For Each mChild As Form In Me.MdiChildren

                            ' MdiChildren returns an array, so closing children inside this loop
                            ' does not disturb the iteration. Each child that fails WinMan's
                            ' authorization check for the new user is closed.
                            If Not WinMan.Current.CheckAuthorization(mChild) Then

                                Jallavik.Framework.App.frmLoadingWaitWin.CloseForm()
                                If mChild IsNot Nothing Then mChild.Close()

                            End If

                        Next

                        'Serve caso #2
                        WinMan.Current.Reset()

                        'Reset delle Barre che non servono piu:

                        Me.panArchivio = New frmArchivio
                        ' The side panels are recreated for the new user and their open events are
                        ' reattached. panFileSharing gets no handler here.
                        AddHandler Me.panArchivio.eOpenForm, AddressOf pan_eOpenForm
                        AddHandler Me.panArchivio.eOpenHome, AddressOf panArchivio_eOpenHome

                        Me.panNormativa = New frmNormativa
                        AddHandler Me.panNormativa.eOpenForm, AddressOf pan_eOpenForm

                        Me.panCheckList = New frmCheckList
                        AddHandler Me.panCheckList.eOpenForm, AddressOf pan_eOpenForm

                        Me.panFileSharing = New frmFileSharing

                        ' WinMan was reset before the panels were replaced and is initialised on
                        ' the dock panel only after that.
                        WinMan.Current.Init(Me.DockPanel)

                        Jallavik.Framework.App.frmLoadingWaitWin.CloseForm()
                        mResult = True

                    Else

                        If mUserMan.LastError > 0 Then BaseApp.Current.EventMan.Display()

                    End If

                Else

                    If mUserMan.LastError > 0 Then BaseApp.Current.EventMan.Display()

                End If

            Else

                If mUserMan.LastError > 0 Then BaseApp.Current.EventMan.Display()

            End If

        Catch ex As Exception

            ' The wait window is closed first so the error message is not hidden behind it.
            Jallavik.Framework.App.frmLoadingWaitWin.CloseForm()
            BaseApp.Current.EventMan.Generate(ex)
            BaseApp.Current.EventMan.Display()
            mResult = False

        Finally

        End Try

        Return mResult

    End Function

    ''' <summary>
    ''' Writes the current user's exported configuration to storage by merging it into the stored
    ''' rows. Returns True on success or when there is nothing to export. An exception generates an
    ''' event and returns False without displaying it, leaving display to the caller.
    ''' </summary>
    Private Function priSaveUserSetting() As Boolean

        Dim mResult As Boolean = False
        Dim mDataObjectFactory As DataObjectFactory
        Dim mDataObject As IDataObject(Of DataSet)
        Dim mCemfuDataSet As Jallavik.Macchine.Datasets.cemfuDataSet
        Dim mUCRowsSource() As DataRow

        Try

            'Copia delle impostazioni dell'utente
            mUCRowsSource = clUtente.CurrentUser.EsportaConfigurazione

            ' An export that is Nothing or empty skips storage entirely and still counts as
            ' success.
            If mUCRowsSource IsNot Nothing AndAlso mUCRowsSource.Length > 0 Then
                'Caricamento delle impostazioni attualmente in archivio
                mCemfuDataSet = New Macchine.Datasets.cemfuDataSet
                mDataObjectFactory = New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)
                mDataObject = mDataObjectFactory.Create("UtenteConfigurazione")
                ' The fill command receives the user's GUID and the UtenteConfigurazione and
                ' Statistiche tables, so the lookups below run against what was loaded here.
                mDataObject.Fill(mCemfuDataSet, New DataObjectCommand("FillConfigurazione", clUtente.CurrentUser.UserGUID, "UtenteConfigurazione", "Statistiche"))

                'inserimento delle impostazioni effettive nel DataSet.
                Dim mParent As Macchine.Datasets.cemfuDataSet.UtenteConfigurazioneRow

                For Each mRow As DataRow In mUCRowsSource

                    'Ricerco il parent stabilendo se inserire o aggiornare
                    mParent = mCemfuDataSet.UtenteConfigurazione.FindByGUID(DirectCast(mRow.Item("GUID"), Guid))

                    ' A GUID not yet stored becomes a new row owned by the current user. ID, Dato
                    ' and Valore are each copied, or set null when the source is null.
                    If mParent Is Nothing Then

                        mParent = mCemfuDataSet.UtenteConfigurazione.NewUtenteConfigurazioneRow

                        mParent.GUID = mRow.Item("GUID")
                        mParent.GUIDP_Utente = clUtente.CurrentUser.UserGUID
                        If Not mRow.IsNull("ID") Then mParent.ID = mRow.Item("ID") Else mParent.SetIDNull()
                        If Not mRow.IsNull("Dato") Then mParent.Dato = mRow.Item("Dato") Else mParent.SetDatoNull()
                        If Not mRow.IsNull("Valore") Then mParent.Valore = mRow.Item("Valore") Else mParent.SetValoreNull()

                        mCemfuDataSet.UtenteConfigurazione.AddUtenteConfigurazioneRow(mParent)

                    Else
                        'Gli unici elementi che cambiano sono i valori associati.
                        If mRow.IsNull("Valore") Then

                            ' Existing rows update only Valore, converted to text, while ID and
                            ' Dato keep their stored values.
                            mParent.SetValoreNull()

                        Else

                            mParent.Valore = mRow.Item("Valore").ToString

                        End If

                    End If

                Next

                ' All inserts and changes are written in a single Update call after the loop.
                mDataObject.Update(mCemfuDataSet, New DataObjectCommand("UpdateConfigurazione", clUtente.CurrentUser.UserGUID, "UtenteConfigurazione", "Statistiche"))

            End If

            mResult = True

        Catch ex As Exception

            BaseApp.Current.EventMan.Generate(ex)
            mResult = False

        Finally

        End Try

        Return mResult

    End Function

End Class
