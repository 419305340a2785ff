Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Framework.Users

Namespace Core.WinManager

    ''' <summary>
    ''' Gestore delle finestre: apre le finestre proprietà (PRO), gestione (MAN) e documento (DOC)
    ''' degli oggetti, e passa ricarica e ricerca nell'albero ai pannelli IWinManagerHelper.
    ''' </summary>
    Public Class WinMan

        Private Shared mCurrent As WinMan

        Public Event eInitDockPanel(ByRef dp As DockPanel)
        Public Event eLoadDockPanel(ByRef dp As DockPanel, ByRef boRitorno As Boolean)
        Public Event eResetDockPanel()

        Private dpMain As DockPanel
        ' I pannelli IWinManagerHelper agganciati al DockPanel da Init
        Private lstHelpers As New List(Of IWinManagerHelper)
        ' Le finestre MAN e DOC aperte da WinMan
        Private lstFinestre As New List(Of Form)

        Public Shared ReadOnly Property Current() As WinMan
            Get
                If mCurrent Is Nothing Then mCurrent = New WinMan
                Return mCurrent
            End Get
        End Property

#Region " DockPanel "

        ''' <summary>
        ''' Chiede prima di caricare una disposizione salvata; se nessuno la carica, fa disporre i pannelli
        ''' (eInitDockPanel). Poi registra i pannelli IWinManagerHelper ospitati dal DockPanel.
        ''' </summary>
        Public Sub Init(ByVal dp As DockPanel)
            Dim boCaricato As Boolean = False
            dpMain = dp
            RaiseEvent eLoadDockPanel(dp, boCaricato)
            If Not boCaricato Then RaiseEvent eInitDockPanel(dp)
            lstHelpers.Clear()
            ' I pannelli stanno nelle aree che il DockPanel apre sul suo form
            priFindHelpers(dp.FindForm)
        End Sub

        Private Sub priFindHelpers(ByVal ctl As Control)
            If ctl Is Nothing Then Return
            For Each c As Control In ctl.Controls
                If TypeOf c Is IWinManagerHelper Then
                    If Not lstHelpers.Contains(CType(c, IWinManagerHelper)) Then lstHelpers.Add(CType(c, IWinManagerHelper))
                Else
                    priFindHelpers(c)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Fa rimuovere i pannelli (eResetDockPanel) e chiude le finestre aperte da WinMan.
        ''' </summary>
        Public Sub Reset()
            RaiseEvent eResetDockPanel()
            lstHelpers.Clear()
            For Each frm As Form In lstFinestre.ToArray
                frm.Close()
            Next
        End Sub

#End Region

#Region " Apertura finestre "

        Public Sub Open(ByVal e As OpenFormEventArgs)
            If TypeOf e Is OpenProFormEventArgs Then
                OpenPRO(CType(e, OpenProFormEventArgs))
            ElseIf TypeOf e Is OpenManFormEventArgs Then
                OpenMAN(CType(e, OpenManFormEventArgs))
            ElseIf TypeOf e Is OpenDocFormEventArgs Then
                OpenDOC(CType(e, OpenDocFormEventArgs))
            End If
        End Sub

        ''' <summary>
        ''' Apre la finestra proprietà in modo modale; e.FormResult riceve il suo risultato.
        ''' Rende True se la finestra è stata aperta.
        ''' </summary>
        Public Function OpenPRO(ByVal e As OpenProFormEventArgs) As Boolean
            Dim frm As frmPro
            Try
                frm = New frmPro(e)
            Catch ex As Exception
                BaseApp.Current.EventMan.Generate(ex)
                BaseApp.Current.EventMan.Display()
                Return False
            End Try
            Using frm
                If Not CheckAuthorization(frm) Then Return False
                e.FormResult = frm.ShowDialog(priProprietario)
            End Using
            ' le finestre gestione aperte mostrano la riga salvata
            If e.FormResult = DialogResult.OK Then lstFinestre.OfType(Of frmMan)().ToList.ForEach(Sub(m) m.Ricarica())
            Return True
        End Function

        ''' <summary>
        ''' Apre la finestra gestione, o porta avanti, riletta, quella già aperta con la stessa richiesta.
        ''' </summary>
        Public Sub OpenMAN(ByVal e As OpenManFormEventArgs)
            For Each frm As frmMan In lstFinestre.OfType(Of frmMan)()
                With frm.Args
                    If .Object = e.Object AndAlso .ObjectParent = e.ObjectParent AndAlso .Filter = e.Filter AndAlso Object.Equals(.Parametro("GUIDP"), e.Parametro("GUIDP")) Then
                        frm.Ricarica()
                        frm.Activate()
                        If e.Parametro("GUIDSEL") IsNot Nothing Then frm.Seleziona(CType(e.Parametro("GUIDSEL"), Guid))
                        Return
                    End If
                End With
            Next
            Try
                priMostra(New frmMan(e))
            Catch ex As Exception
                BaseApp.Current.EventMan.Generate(ex)
                BaseApp.Current.EventMan.Display()
            End Try
        End Sub

        ''' <summary>
        ''' Apre il documento, o porta avanti quello già aperto; GUIDSEL ne seleziona una riga.
        ''' </summary>
        Public Sub OpenDOC(ByVal e As OpenDocFormEventArgs)
            Dim frmD As frmDoc = lstFinestre.OfType(Of frmDoc)().FirstOrDefault(Function(f) f.Oggetto = e.Object AndAlso f.GUID = e.GUID)
            Try
                If frmD Is Nothing Then
                    frmD = New frmDoc(e.Object, e.GUID)
                    If Not priMostra(frmD) Then Return
                Else
                    frmD.Activate()
                End If
                If e.Parametro("GUIDSEL") IsNot Nothing Then frmD.Seleziona(CType(e.Parametro("GUIDSEL"), Guid))
            Catch ex As Exception
                BaseApp.Current.EventMan.Generate(ex)
                BaseApp.Current.EventMan.Display()
            End Try
        End Sub

        ''' <summary>
        ''' Ricrea un documento dalla sua stringa di persistenza "frmDoc,oggetto,GUID".
        ''' </summary>
        Public Function GetDocRef(ByVal sObject As String, ByVal sGUID As String) As IDockContent
            Try
                Dim frm As New frmDoc(sObject, New Guid(sGUID))
                If Not CheckAuthorization(frm) Then Return Nothing
                priRegistra(frm)
                Return frm
            Catch ex As Exception
                BaseApp.Current.EventMan.Generate(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' L'utente corrente può aprire la finestra? Ci vuole un utente collegato con un ruolo; per le
        ''' finestre PRO, MAN e DOC valgono in più le regole del loro oggetto.
        ''' </summary>
        Public Function CheckAuthorization(ByVal frm As Form) As Boolean
            Dim u As clUtente = clUtente.CurrentUser
            If frm Is Nothing OrElse u Is Nothing OrElse Not u.IsLogged OrElse u.Ruolo = enRuoliUtente.Nothing Then Return False
            Dim sOggetto As String = Nothing
            If TypeOf frm Is frmPro Then sOggetto = CType(frm, frmPro).Oggetto
            If TypeOf frm Is frmMan Then sOggetto = CType(frm, frmMan).Args.ObjectListed
            If TypeOf frm Is frmDoc Then sOggetto = CType(frm, frmDoc).Oggetto
            Select Case sOggetto
                Case "UtenteConfigurazione"
                    ' la configurazione dal vivo (about:config) è del solo Root
                    Return u.Ruolo >= enRuoliUtente.Root
                Case "Utente"
                    ' gli utenti si gestiscono dall'amministratore in su; le proprie proprietà le apre ognuno
                    If TypeOf frm Is frmPro AndAlso u.UserGUID.Equals(CType(frm, frmPro).Riga("GUID")) Then Return True
                    Return u.Ruolo >= enRuoliUtente.Administrator
            End Select
            If TypeOf frm Is frmPro AndAlso u.Ruolo = enRuoliUtente.Guest Then
                ' l'ospite modifica soltanto i progetti concessi (EditProgetto per GUID)
                If sOggetto <> "Progetto" Then Return False
                Dim auth As clAutorizzazioneUtente = u.GetAuthorization(enumAuthorizations.EditProgetto)
                Dim dic As Dictionary(Of Guid, enValoreAutorizzazione) = If(auth Is Nothing, Nothing, auth.GetGUIDDictionary)
                Dim v As enValoreAutorizzazione
                Return dic IsNot Nothing AndAlso dic.TryGetValue(CType(CType(frm, frmPro).Riga("GUID"), Guid), v) AndAlso v <> enValoreAutorizzazione.Mai
            End If
            Return True
        End Function

        ' Mostra una finestra MAN o DOC nel DockPanel (da sola senza DockPanel), se l'utente può aprirla
        Private Function priMostra(ByVal frm As DockContent) As Boolean
            If Not CheckAuthorization(frm) Then
                frm.Dispose()
                Return False
            End If
            priRegistra(frm)
            If dpMain Is Nothing Then frm.Show() Else frm.Show(dpMain)
            Return True
        End Function

        Private Sub priRegistra(ByVal frm As Form)
            lstFinestre.Add(frm)
            ' chiusa (o eliminata con la finestra principale) esce dall'elenco
            AddHandler frm.Disposed, Sub(s As Object, ea As EventArgs) lstFinestre.Remove(CType(s, Form))
        End Sub

        Private Function priProprietario() As Form
            If dpMain Is Nothing Then Return Nothing
            Return dpMain.FindForm
        End Function

        ''' <summary>
        ''' La tabella di un oggetto: il nome stesso, salvo i documenti del fascicolo e le check list.
        ''' </summary>
        Friend Shared Function Tabella(ByVal sObject As String) As String
            Select Case sObject.ToUpper
                Case "DOCFTAS"
                    Return "docFTASScheda"
                Case "DOCFTMC"
                    Return "docFTMCDato"
                Case "CHECKLIST"
                    Return "Norma"
            End Select
            Return sObject
        End Function

#End Region

#Region " Albero "

        ''' <summary>
        ''' Ricarica gli alberi di tutti i pannelli, o di quelli che mostrano l'oggetto.
        ''' </summary>
        Public Sub ReloadTree(Optional ByVal sOggetto As String = "*", Optional ByVal gGUID As Guid = Nothing)
            For Each h As IWinManagerHelper In lstHelpers.ToArray
                h.ReloadTree(sOggetto, gGUID)
            Next
        End Sub

        ''' <summary>
        ''' Mostra l'oggetto nell'albero del pannello che lo contiene: il primo che lo trova.
        ''' </summary>
        Public Function EnsureVisibleInTree(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal boEventi As Boolean, ByVal boEspandi As Boolean) As Boolean
            For Each h As IWinManagerHelper In lstHelpers.ToArray
                If h.EnsureVisibleInTree(sOggetto, gGUID, boEventi, boEspandi) Then Return True
            Next
            Return False
        End Function

#End Region

    End Class

End Namespace
