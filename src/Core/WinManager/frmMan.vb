Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Docking
Imports Jallavik.Framework.UI.Icons

Namespace Core.WinManager

    ''' <summary>
    ''' Finestra gestione (MAN): le righe dell'oggetto elencato sotto il padre (GUIDP), con il filtro e i
    ''' Parameters ORDER, TitleWin/TitleBig, ICON32, IMAGELIST.*, GUIDSEL e ADMIN.NEW/ADMIN.DEL. Apre la finestra
    ''' proprietà di una riga, ne crea di nuove ed elimina.
    ''' </summary>
    Public Class frmMan
        Inherits DockContent

        Private dati As clOggettoDati
        Private eArgs As OpenManFormEventArgs
        Private sColonnaPadre As String
        Private gPadre As Guid = Guid.Empty
        Private dvRighe As DataView
        Private ilIcone As ImageList
        Private WithEvents grdRighe As New DataGridView
        Private WithEvents tbrNew As New ToolStripButton
        Private WithEvents tbrProp As New ToolStripButton
        Private WithEvents tbrDel As New ToolStripButton

        Public Sub New(ByVal e As OpenManFormEventArgs)
            eArgs = e
            dati = New clOggettoDati(e.ObjectListed)
            ' ("Azienda","Progetto") elenca i progetti con GUIDP_Azienda = GUIDP; senza GUIDP tutta la tabella
            If e.ObjectParent <> String.Empty AndAlso e.Parametro("GUIDP") IsNot Nothing Then
                gPadre = CType(e.Parametro("GUIDP"), Guid)
                sColonnaPadre = "GUIDP_" & e.Object
            End If
            InitializeComponent()
            Ricarica()
            If e.Parametro("GUIDSEL") IsNot Nothing Then Seleziona(CType(e.Parametro("GUIDSEL"), Guid))
        End Sub

        ''' <summary>
        ''' La richiesta che ha aperto la finestra.
        ''' </summary>
        Public ReadOnly Property Args() As OpenManFormEventArgs
            Get
                Return eArgs
            End Get
        End Property

        ''' <summary>
        ''' La vista delle righe elencate, filtrate e ordinate.
        ''' </summary>
        Public ReadOnly Property Righe() As DataView
            Get
                Return dvRighe
            End Get
        End Property

        Private Sub InitializeComponent()
            Dim sTitolo As String = If(eArgs.Parametro("TitleWin"), BaseApp.GetString("Gestione") & " " & BaseApp.GetString(dati.Oggetto))
            Me.Text = sTitolo
            Me.TabText = sTitolo

            Dim panTitolo As New Panel
            panTitolo.Dock = DockStyle.Top
            panTitolo.Height = 44
            Dim picIcona As New PictureBox
            picIcona.SetBounds(6, 6, 32, 32)
            picIcona.Image = TryCast(eArgs.Parametro("ICON32"), Image)
            Dim labTitolo As New Label
            labTitolo.SetBounds(44, 6, 600, 32)
            labTitolo.Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold)
            labTitolo.Text = If(eArgs.Parametro("TitleBig"), sTitolo)
            panTitolo.Controls.Add(picIcona)
            panTitolo.Controls.Add(labTitolo)

            ' il nome della barra che la finestra principale unisce alla sua (reMerge)
            Dim barMain As New ToolStrip With {.Name = "barMain"}
            tbrNew.Text = BaseApp.GetString("Nuovo")
            tbrProp.Text = BaseApp.GetString("Proprietà")
            tbrDel.Text = BaseApp.GetString("Elimina")
            tbrNew.Enabled = Not Object.Equals(eArgs.Parametro("ADMIN.NEW"), False)
            tbrDel.Enabled = Not Object.Equals(eArgs.Parametro("ADMIN.DEL"), False)
            barMain.Items.AddRange(New ToolStripItem() {tbrNew, tbrProp, tbrDel})

            grdRighe.Dock = DockStyle.Fill
            grdRighe.ReadOnly = True
            grdRighe.AllowUserToAddRows = False
            grdRighe.AllowUserToDeleteRows = False
            grdRighe.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            grdRighe.MultiSelect = False
            If eArgs.Parametro("IMAGELIST.NAME") IsNot Nothing AndAlso absIconManager.Current IsNot Nothing Then
                ' l'icona di ogni riga nella prima misura di IMAGELIST.FORMAT ("16;24;32;48;")
                Dim sMisura As String = CStr(If(eArgs.Parametro("IMAGELIST.FORMAT"), "16")).Split(";"c)(0)
                ilIcone = absIconManager.Current.Library(CType(CInt(sMisura), enIconSize))
                Dim colIcona As New DataGridViewImageColumn With {.Name = "colIcona", .HeaderText = String.Empty}
                ' le righe senza icona restano vuote (Mono disegna una croce per Nothing)
                colIcona.DefaultCellStyle.NullValue = New Bitmap(ilIcone.ImageSize.Width, ilIcone.ImageSize.Height)
                grdRighe.Columns.Add(colIcona)
            End If

            Me.Controls.Add(grdRighe)
            Me.Controls.Add(barMain)
            Me.Controls.Add(panTitolo)
            Me.ClientSize = New Size(640, 400)
        End Sub

        ''' <summary>
        ''' Rilegge le righe dal database; la riga selezionata resta tale.
        ''' </summary>
        Public Sub Ricarica()
            Dim drv As DataRowView = priRigaSelezionata()
            Dim gSel As Object = If(drv Is Nothing, Nothing, drv("GUID"))
            dati.Carica(sColonnaPadre, gPadre)
            dvRighe = New DataView(dati.Righe, eArgs.Filter, If(eArgs.Parametro("ORDER"), String.Empty), DataViewRowState.CurrentRows)
            grdRighe.DataSource = dvRighe
            If gSel IsNot Nothing Then Seleziona(CType(gSel, Guid))
        End Sub

        ' Portata davanti (menu Finestra, linguetta) mostra le righe come sono ora
        Private Sub frmMan_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
            Ricarica()
        End Sub

        ''' <summary>
        ''' Seleziona la riga con il GUID dato (il parametro GUIDSEL), rendendola corrente.
        ''' </summary>
        Public Sub Seleziona(ByVal gGUID As Guid)
            For Each r As DataGridViewRow In grdRighe.Rows
                If CType(r.DataBoundItem, DataRowView)("GUID").Equals(gGUID) Then
                    grdRighe.CurrentCell = r.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                    Exit For
                End If
            Next
        End Sub

        Private Function priRigaSelezionata() As DataRowView
            If grdRighe.SelectedRows.Count = 0 Then Return Nothing
            Return CType(grdRighe.SelectedRows(0).DataBoundItem, DataRowView)
        End Function

        Private Sub priApri(ByVal e As OpenProFormEventArgs)
            If WinMan.Current.OpenPRO(e) AndAlso e.FormResult = DialogResult.OK Then
                Seleziona(e.GUID)
                ' come un salvataggio dal menu principale, anche gli alberi dei pannelli
                WinMan.Current.ReloadTree()
            End If
        End Sub

        Private Sub tbrNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbrNew.Click
            Dim ea As New OpenProFormEventArgs(dati.Oggetto)
            If sColonnaPadre IsNot Nothing Then ea.Parameters.Add(sColonnaPadre, gPadre)
            ' l'elenco di un solo Tipo (" Tipo = 'CKL' ") crea righe di quel Tipo
            With System.Text.RegularExpressions.Regex.Match(eArgs.Filter, "^\s*Tipo = '(\w+)'\s*$")
                If .Success Then ea.Parameters("Tipo") = .Groups(1).Value
            End With
            For Each sTipo As String In New String() {"Tipo", "TIPO"}
                If eArgs.Parametro(sTipo) IsNot Nothing Then ea.Parameters(sTipo) = eArgs.Parametro(sTipo)
            Next
            priApri(ea)
        End Sub

        Private Sub tbrProp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbrProp.Click, grdRighe.DoubleClick
            Dim drv As DataRowView = priRigaSelezionata()
            If drv IsNot Nothing Then priApri(New OpenProFormEventArgs(dati.Oggetto, CType(drv("GUID"), Guid)))
        End Sub

        Private Sub tbrDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbrDel.Click
            Dim drv As DataRowView = priRigaSelezionata()
            If drv Is Nothing Then Return
            If MessageBox.Show(Me, BaseApp.GetString("Eliminare l'elemento selezionato?"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            drv.Row.Delete()
            If Not dati.Salva() Then BaseApp.Current.EventMan.Display()
            Ricarica()
            WinMan.Current.ReloadTree()
        End Sub

        ' Le colonne si generano a ogni collegamento dei dati (anche alla creazione della griglia): le chiavi
        ' restano nascoste, i titoli tradotti
        Private Sub grdRighe_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles grdRighe.DataBindingComplete
            For Each col As DataGridViewColumn In grdRighe.Columns
                If col.DataPropertyName = String.Empty Then Continue For
                col.Visible = dati.Righe.Columns(col.DataPropertyName).DataType IsNot GetType(Guid)
                col.HeaderText = BaseApp.GetString(col.DataPropertyName)
            Next
            grdRighe.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            For Each col As DataGridViewColumn In grdRighe.Columns
                If col.DataPropertyName <> String.Empty AndAlso col.Width < 80 Then col.Width = 80
            Next
        End Sub

        Private Sub grdRighe_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles grdRighe.CellFormatting
            If ilIcone Is Nothing OrElse e.RowIndex < 0 OrElse grdRighe.Columns(e.ColumnIndex).Name <> "colIcona" Then Return
            Dim i As Integer = absIconManager.Current.GetIconIndexFromLibraryForRow(CType(grdRighe.Rows(e.RowIndex).DataBoundItem, DataRowView).Row)
            e.Value = If(i >= 0, ilIcone.Images(i), grdRighe.Columns(e.ColumnIndex).DefaultCellStyle.NullValue)
        End Sub

    End Class

End Namespace
