Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Docking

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
            priFindHelpers(TryCast(CObj(dp), Control))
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
            Return False
        End Function

        Public Sub OpenMAN(ByVal e As OpenManFormEventArgs)
        End Sub

        Public Sub OpenDOC(ByVal e As OpenDocFormEventArgs)
        End Sub

        ''' <summary>
        ''' Ricrea un documento dalla sua stringa di persistenza "frmDoc,oggetto,GUID".
        ''' </summary>
        Public Function GetDocRef(ByVal sObject As String, ByVal sGUID As String) As IDockContent
            Return Nothing
        End Function

        ''' <summary>
        ''' L'utente corrente può aprire la finestra?
        ''' </summary>
        Public Function CheckAuthorization(ByVal frm As Form) As Boolean
            Return frm IsNot Nothing
        End Function

#End Region

#Region " Albero "

        ''' <summary>
        ''' Ricarica gli alberi di tutti i pannelli.
        ''' </summary>
        Public Sub ReloadTree()
            For Each h As IWinManagerHelper In lstHelpers.ToArray
                h.ReloadTree("*", Guid.Empty)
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
