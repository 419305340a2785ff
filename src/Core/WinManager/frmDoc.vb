Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Docking

Namespace Core.WinManager

    ''' <summary>
    ''' Finestra documento (DOC): le righe della tabella dell'oggetto per il GUID (tutte con il GUID vuoto)
    ''' in una griglia modificabile. isModi dice se ci sono modifiche da salvare, UpdateItem le salva.
    ''' Si ricrea dalla stringa di persistenza "frmDoc,oggetto,GUID".
    ''' </summary>
    Public Class frmDoc
        Inherits DockContent

        Private dati As clOggettoDati
        Private sOggetto As String
        Private gGUID As Guid
        Private sColonnaChiave As String
        Private WithEvents grdRighe As New DataGridView
        Private WithEvents tbrSave As New ToolStripButton
        Private WithEvents tbrDel As New ToolStripButton

        Public Sub New(ByVal sOggetto As String, ByVal gGUID As Guid)
            Me.sOggetto = sOggetto
            Me.gGUID = gGUID
            ' Il documento di una norma sono i suoi requisiti
            dati = New clOggettoDati(If(sOggetto = "Norma", "Requisito", sOggetto))
            ' Le righe del documento sono i figli del GUID; senza padre nella tabella, la riga stessa
            If gGUID <> Guid.Empty Then sColonnaChiave = If(dati.ColonnaPadre, "GUID")
            InitializeComponent()
            dati.Carica(sColonnaChiave, gGUID)
            AddHandler dati.Righe.TableNewRow, AddressOf priNuovaRiga
            AddHandler dati.Righe.RowDeleting, AddressOf priCancellaRiga
            grdRighe.DataSource = dati.Righe
        End Sub

        Public ReadOnly Property Oggetto() As String
            Get
                Return sOggetto
            End Get
        End Property

        Public ReadOnly Property GUID() As Guid
            Get
                Return gGUID
            End Get
        End Property

        ''' <summary>
        ''' Le righe del documento.
        ''' </summary>
        Public ReadOnly Property Righe() As DataTable
            Get
                Return dati.Righe
            End Get
        End Property

        Private Sub InitializeComponent()
            Me.Text = BaseApp.GetString(sOggetto)
            Me.TabText = Me.Text

            ' il nome della barra che la finestra principale unisce alla sua (reMerge)
            Dim tbrDoc As New ToolStrip With {.Name = "barMain"}
            tbrSave.Text = BaseApp.GetString("Salva")
            tbrDel.Text = BaseApp.GetString("Elimina")
            tbrDoc.Items.AddRange(New ToolStripItem() {tbrSave, tbrDel})

            grdRighe.Dock = DockStyle.Fill

            Me.Controls.Add(grdRighe)
            Me.Controls.Add(tbrDoc)
            Me.ClientSize = New Size(640, 400)
        End Sub

        ''' <summary>
        ''' Seleziona la riga con il GUID dato (il parametro GUIDSEL).
        ''' </summary>
        Public Sub Seleziona(ByVal gSel As Guid)
            For Each r As DataGridViewRow In grdRighe.Rows
                If r.DataBoundItem IsNot Nothing AndAlso CType(r.DataBoundItem, DataRowView)("GUID").Equals(gSel) Then
                    grdRighe.CurrentCell = r.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Ci sono modifiche non salvate?
        ''' </summary>
        Public ReadOnly Property isModi() As Boolean
            Get
                priConfermaModifica()
                isModi = dati.ds.HasChanges
                priCollega()
            End Get
        End Property

        ''' <summary>
        ''' Salva le modifiche; rende False, con l'evento generato, se il salvataggio non riesce.
        ''' </summary>
        Public Function UpdateItem() As Boolean
            priConfermaModifica()
            UpdateItem = dati.Salva()
            priCollega()
            ' gli alberi dei pannelli mostrano le righe salvate
            If UpdateItem Then WinMan.Current.ReloadTree(sOggetto, gGUID)
        End Function

        ' Porta nella tabella la cella e la riga in modifica nella griglia, che resta staccata
        Private Sub priConfermaModifica()
            grdRighe.EndEdit()
            Me.BindingContext(dati.Righe).EndCurrentEdit()
            ' le righe nuove lasciate vuote (o con i soli valori predefiniti) nella griglia non sono righe del documento: si tolgono
            ' a griglia staccata (o quella di Mono ne aggiunge altre); staccandosi apre ancora una riga, che si annulla
            grdRighe.DataSource = Nothing
            Me.BindingContext(dati.Righe).CancelCurrentEdit()
            For Each dr As DataRow In dati.Righe.Select(String.Empty, String.Empty, DataViewRowState.Added)
                If dati.Righe.Columns.Cast(Of DataColumn).All(Function(c) c.DataType Is GetType(Guid) OrElse dr.IsNull(c) OrElse dr(c).Equals(c.DefaultValue)) Then dr.Delete()
            Next
        End Sub

        ' Le righe tornano in una griglia nuova: quella di Mono, dopo le righe in più che aggiunge, non mostra più la riga nuova
        Private Sub priCollega()
            grdRighe = NuovaGriglia(Me, grdRighe, dati.Righe)
            grdRighe.DataSource = dati.Righe
        End Sub

        ''' <summary>
        ''' Stacca la griglia del form dalle sue righe e ne rende una nuova al suo posto, con il fuoco se l'aveva quella,
        ''' da legare alle stesse una volta nel suo campo WithEvents (i gestori del collegamento vi si uniscono solo allora).
        ''' </summary>
        Friend Shared Function NuovaGriglia(ByVal frm As Form, ByVal grd As DataGridView, ByVal righe As DataTable) As DataGridView
            Dim bFuoco As Boolean = grd.ContainsFocus
            grd.DataSource = Nothing
            frm.BindingContext(righe).CancelCurrentEdit()
            frm.Controls.Remove(grd)
            grd.Dispose()
            NuovaGriglia = New DataGridView With {.Dock = DockStyle.Fill}
            frm.Controls.Add(NuovaGriglia)
            NuovaGriglia.BringToFront()
            If bFuoco Then NuovaGriglia.Focus()
        End Function

        Protected Overrides Function GetPersistString() As String
            Return "frmDoc," & sOggetto & "," & gGUID.ToString
        End Function

        ' Le righe nuove ricevono il loro GUID e la chiave del documento; la configurazione senza chiave (about:config) è
        ' dell'utente corrente
        Private Sub priNuovaRiga(ByVal sender As Object, ByVal e As DataTableNewRowEventArgs)
            e.Row("GUID") = Guid.NewGuid
            If sColonnaChiave IsNot Nothing AndAlso sColonnaChiave <> "GUID" Then e.Row(sColonnaChiave) = gGUID
            If sColonnaChiave Is Nothing AndAlso dati.Tabella = "UtenteConfigurazione" Then e.Row("GUIDP_Utente") = Framework.Users.clUtente.CurrentUser.UserGUID
        End Sub

        ' La riga aggiunta cliccando la riga nuova entra subito nella tabella, e la si scrive in una griglia nuova: quella di Mono,
        ' chiudendo la modifica della sua riga nuova, ne aggiunge un'altra mentre la toglie e si ferma
        Private Sub grdRighe_UserAddedRow(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles grdRighe.UserAddedRow
            Dim iColonna As Integer = grdRighe.CurrentCellAddress.X
            Me.BeginInvoke(New MethodInvoker(Sub()
                                                 Me.BindingContext(dati.Righe).EndCurrentEdit()
                                                 priCollega()
                                                 grdRighe.CurrentCell = grdRighe(iColonna, grdRighe.RowCount - 2)
                                                 grdRighe.Focus()
                                             End Sub))
        End Sub

        ' La cella corrente si lascia prima che la riga si tolga (con Elimina o con il tasto Canc della griglia): su una riga
        ' tolta, Mono non la lascia più
        Private Sub priCancellaRiga(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
            grdRighe.CurrentCell = Nothing
        End Sub

        Private Sub tbrSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbrSave.Click
            If Not UpdateItem() Then BaseApp.Current.EventMan.Display()
        End Sub

        Private Sub tbrDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbrDel.Click
            ' si cancellano le righe dei dati (la griglia di Mono, togliendo le sue, le lascia) e le restanti tornano in una griglia nuova
            Dim drvCancella = (From r As DataGridViewRow In grdRighe.SelectedRows Where Not r.IsNewRow Select r.DataBoundItem).ToList
            For Each drv As DataRowView In drvCancella
                drv.Delete()
            Next
            priCollega()
        End Sub

        Private Sub frmDoc_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            If e.Cancel OrElse Not isModi Then Return
            Select Case MessageBox.Show(Me, BaseApp.GetString("Salvare le modifiche?"), Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    If Not UpdateItem() Then
                        BaseApp.Current.EventMan.Display()
                        e.Cancel = True
                    End If
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End Sub

        ' Le colonne si generano a ogni collegamento dei dati (anche alla creazione della griglia): le chiavi
        ' restano nascoste, i titoli tradotti
        Private Sub grdRighe_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles grdRighe.DataBindingComplete
            For Each col As DataGridViewColumn In grdRighe.Columns
                col.Visible = dati.Righe.Columns(col.DataPropertyName).DataType IsNot GetType(Guid)
                col.HeaderText = BaseApp.GetString(col.DataPropertyName)
            Next
            grdRighe.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            For Each col As DataGridViewColumn In grdRighe.Columns
                If col.DataPropertyName <> String.Empty AndAlso col.Width < 80 Then col.Width = 80
            Next
        End Sub

    End Class

End Namespace
