Imports Jallavik.Framework.App

Namespace Core.WinManager

    ''' <summary>
    ''' Finestra proprietà (PRO) di un oggetto: una riga della sua tabella, nuova o per GUID, con un campo
    ''' per colonna. I Parameters impostano le colonne della riga nuova (TIPO/Tipo, GUIDP per la chiave del
    ''' padre...). OK salva la riga e la sua Statistiche.
    ''' </summary>
    Public Class frmPro
        Inherits Form

        Private dati As clOggettoDati
        Private drRiga As DataRow
        Private boNuova As Boolean
        Private dicCampi As New Dictionary(Of String, Control)
        ' Le colonne impostate dai Parameters
        Private lstImpostate As New List(Of String)
        Private tlpCampi As New TableLayoutPanel
        Private WithEvents buOk As New Button
        Private WithEvents buCancel As New Button

        Public Sub New(ByVal e As OpenProFormEventArgs)
            dati = New clOggettoDati(e.Object)
            ' Con il GUID vuoto non si legge alcuna riga, ma la tabella riceve le sue colonne
            dati.Carica("GUID", e.GUID)
            If e.GUID <> Guid.Empty Then drRiga = dati.Righe.Rows.Find(e.GUID)
            If drRiga Is Nothing Then
                boNuova = True
                drRiga = dati.NuovaRiga
                priImpostaParametri(e.Parameters)
            End If
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Il nome dell'oggetto della finestra.
        ''' </summary>
        Public ReadOnly Property Oggetto() As String
            Get
                Return dati.Oggetto
            End Get
        End Property

        ''' <summary>
        ''' La riga modificata dalla finestra.
        ''' </summary>
        Public ReadOnly Property Riga() As DataRow
            Get
                Return drRiga
            End Get
        End Property

        Private Sub priImpostaParametri(ByVal dicPara As Dictionary(Of String, Object))
            If dicPara Is Nothing Then Return
            For Each kv As KeyValuePair(Of String, Object) In dicPara
                Dim sColonna As String = If(kv.Key = "GUIDP", dati.ColonnaPadre, kv.Key)
                ' DataColumnCollection cerca i nomi senza distinguere le maiuscole: TIPO imposta Tipo
                If sColonna IsNot Nothing AndAlso dati.Righe.Columns.Contains(sColonna) AndAlso sColonna <> "GUID" Then
                    drRiga(sColonna) = If(kv.Value, DBNull.Value)
                    lstImpostate.Add(dati.Righe.Columns(sColonna).ColumnName)
                End If
            Next
        End Sub

        Private Sub InitializeComponent()
            Me.Text = BaseApp.GetString("Proprietà") & " - " & BaseApp.GetString(dati.Oggetto)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(460, 120)

            tlpCampi.ColumnCount = 2
            tlpCampi.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 140))
            tlpCampi.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            tlpCampi.Dock = DockStyle.Fill
            tlpCampi.AutoScroll = True
            tlpCampi.Padding = New Padding(8)

            For Each c As DataColumn In dati.Righe.Columns
                ' Le chiavi (GUID e GUIDP_) non si scrivono a mano: vengono dai Parameters; il padre che non ne viene si
                ' sceglie tra le righe della sua tabella
                Dim sPadre As String = If(c.ColumnName.StartsWith("GUIDP_") AndAlso Not lstImpostate.Contains(c.ColumnName), c.ColumnName.Substring(6), String.Empty)
                If (c.DataType Is GetType(Guid) AndAlso Not dati.ds.Tables.Contains(sPadre)) OrElse c.DataType Is GetType(Byte()) Then Continue For
                Dim ctl As Control
                If sPadre <> String.Empty Then
                    ctl = priPadre(sPadre, drRiga(c))
                ElseIf c.DataType Is GetType(Boolean) Then
                    Dim chk As New CheckBox
                    chk.Checked = Not drRiga.IsNull(c) AndAlso CBool(drRiga(c))
                    ctl = chk
                ElseIf c.DataType Is GetType(DateTime) Then
                    Dim dtp As New DateTimePicker
                    dtp.ShowCheckBox = True
                    If drRiga.IsNull(c) Then dtp.Checked = False Else dtp.Value = CDate(drRiga(c))
                    ctl = dtp
                Else
                    Dim txt As New TextBox
                    txt.Text = drRiga(c).ToString
                    If c.ColumnName = "Password" Then
                        ' la password si scrive nuova; vuota resta quella memorizzata (un'impronta)
                        txt.UseSystemPasswordChar = True
                        txt.Text = String.Empty
                    ElseIf c.ColumnName = "DS" Then
                        txt.Multiline = True
                        txt.ScrollBars = ScrollBars.Vertical
                        txt.Height = 60
                    End If
                    ctl = txt
                End If
                ctl.Name = "txt" & c.ColumnName
                ctl.Dock = DockStyle.Fill
                ' il proprio ruolo lo cambia soltanto chi gestisce gli utenti (la lista Utenti rifiuta gli altri)
                If dati.Tabella = "Utente" AndAlso c.ColumnName = "Ruolo" Then ctl.Enabled = Framework.Users.clUtente.CurrentUser.Ruolo >= Framework.Users.enRuoliUtente.Administrator
                Dim lab As New Label
                lab.Text = BaseApp.GetString(If(sPadre = String.Empty, c.ColumnName, sPadre))
                lab.TextAlign = ContentAlignment.MiddleLeft
                lab.Dock = DockStyle.Fill
                tlpCampi.RowStyles.Add(New RowStyle(SizeType.AutoSize))
                tlpCampi.Controls.Add(lab)
                tlpCampi.Controls.Add(ctl)
                dicCampi.Add(c.ColumnName, ctl)
                Me.ClientSize = New Size(460, Math.Min(600, Me.ClientSize.Height + ctl.Height + 6))
            Next

            ' l'ultima riga, vuota, prende lo spazio che resta
            tlpCampi.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            tlpCampi.RowCount = tlpCampi.RowStyles.Count

            Dim panBottoni As New FlowLayoutPanel
            panBottoni.FlowDirection = FlowDirection.RightToLeft
            panBottoni.Dock = DockStyle.Bottom
            panBottoni.Height = 36
            buCancel.Text = BaseApp.GetString("Annulla")
            buCancel.DialogResult = DialogResult.Cancel
            buOk.Text = BaseApp.GetString("OK")
            panBottoni.Controls.Add(buCancel)
            panBottoni.Controls.Add(buOk)

            Me.Controls.Add(tlpCampi)
            Me.Controls.Add(panBottoni)
            Me.AcceptButton = buOk
            Me.CancelButton = buCancel
        End Sub

        ''' <summary>
        ''' Le righe della tabella padre per ragione sociale o codice, dopo una voce vuota (nessun padre); scelta quella di gPadre.
        ''' </summary>
        Private Function priPadre(ByVal sPadre As String, ByVal gPadre As Object) As ComboBox
            Dim padre As New clOggettoDati(sPadre)
            padre.Carica(Nothing, Guid.Empty)
            Dim cbo As New ComboBox
            cbo.DropDownStyle = ComboBoxStyle.DropDownList
            cbo.DisplayMember = If(padre.Righe.Columns.Contains("RagioneSociale"), "RagioneSociale", "CI")
            padre.Righe.DefaultView.Sort = cbo.DisplayMember
            cbo.Items.Add(String.Empty)
            cbo.SelectedIndex = 0
            For Each drv As DataRowView In padre.Righe.DefaultView
                cbo.Items.Add(drv)
                If drv("GUID").Equals(gPadre) Then cbo.SelectedItem = drv
            Next
            Return cbo
        End Function

        ''' <summary>
        ''' Riporta i campi nella riga; rende False se un valore non è del tipo della colonna.
        ''' </summary>
        Private Function priLeggiCampi() As Boolean
            For Each kv As KeyValuePair(Of String, Control) In dicCampi
                Dim c As DataColumn = dati.Righe.Columns(kv.Key)
                Try
                    If TypeOf kv.Value Is CheckBox Then
                        drRiga(c) = CType(kv.Value, CheckBox).Checked
                    ElseIf TypeOf kv.Value Is DateTimePicker Then
                        With CType(kv.Value, DateTimePicker)
                            drRiga(c) = If(.Checked, CObj(.Value), DBNull.Value)
                        End With
                    ElseIf TypeOf kv.Value Is ComboBox Then
                        With CType(kv.Value, ComboBox)
                            drRiga(c) = If(TypeOf .SelectedItem Is DataRowView, CType(.SelectedItem, DataRowView)("GUID"), DBNull.Value)
                        End With
                    ElseIf c.ColumnName = "Password" Then
                        If kv.Value.Text <> String.Empty Then drRiga(c) = Framework.Users.clUtente.HashPassword(kv.Value.Text)
                    ElseIf kv.Value.Text = String.Empty AndAlso c.DataType IsNot GetType(String) Then
                        drRiga(c) = DBNull.Value
                    ElseIf kv.Value.Text <> drRiga(c).ToString Then
                        drRiga(c) = Convert.ChangeType(kv.Value.Text, c.DataType)
                    End If
                Catch ex As Exception
                    kv.Value.Focus()
                    Return False
                End Try
            Next
            Return True
        End Function

        Private Sub buOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buOk.Click
            If Not priLeggiCampi() Then Return
            ' Se il salvataggio non riesce la riga nuova resta nella tabella per il tentativo successivo
            If boNuova AndAlso drRiga.RowState = DataRowState.Detached Then
                If dati.Tabella = "FascicoloTecnico" AndAlso Not drRiga.IsNull("GUIDP_Macchina") Then priNodoFascicolo()
                dati.Righe.Rows.Add(drRiga)
            End If
            If dati.Salva() Then
                Me.DialogResult = DialogResult.OK
            Else
                BaseApp.Current.EventMan.Display()
            End If
        End Sub

        ''' <summary>
        ''' Una sezione nuova entra nell'insieme annidato (NodoSX/NodoDX) del fascicolo della sua macchina:
        ''' in fondo alla sezione del suo gruppo (S10 per AS, S20 per DC, S40 per MC, S50 per AX, S60 per
        ''' CKL), o in fondo al fascicolo. I nodi che seguono si spostano di due.
        ''' </summary>
        Private Sub priNodoFascicolo()
            ' la lettura svuota la tabella: la riga nuova si ricrea con i suoi valori
            Dim arrValori() As Object = drRiga.ItemArray
            dati.Carica("GUIDP_Macchina", CType(drRiga("GUIDP_Macchina"), Guid))
            drRiga = dati.Righe.NewRow
            drRiga.ItemArray = arrValori
            Dim sGruppo As String = Nothing
            Select Case Strings.Left(drRiga("Tipo").ToString, 2)
                Case "AS" : sGruppo = "S10"
                Case "DC" : sGruppo = "S20"
                Case "MC" : sGruppo = "S40"
                Case "AX" : sGruppo = "S50"
                Case "CK" : sGruppo = "S60"
            End Select
            Dim iDX As Integer = 1
            For Each dr As DataRow In dati.Righe.Rows
                If Not dr.IsNull("NodoDX") AndAlso CInt(dr("NodoDX")) >= iDX Then iDX = CInt(dr("NodoDX")) + 1
            Next
            For Each dr As DataRow In dati.Righe.Rows
                If dr("Tipo").ToString = sGruppo AndAlso Not dr.IsNull("NodoDX") Then iDX = CInt(dr("NodoDX"))
            Next
            For Each dr As DataRow In dati.Righe.Rows
                If Not dr.IsNull("NodoSX") AndAlso CInt(dr("NodoSX")) >= iDX Then dr("NodoSX") = CInt(dr("NodoSX")) + 2
                If Not dr.IsNull("NodoDX") AndAlso CInt(dr("NodoDX")) >= iDX Then dr("NodoDX") = CInt(dr("NodoDX")) + 2
            Next
            drRiga("NodoSX") = iDX
            drRiga("NodoDX") = iDX + 1
        End Sub

    End Class

End Namespace
