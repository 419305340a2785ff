Imports Jallavik.Framework.App
Imports Jallavik.Macchine.Datasets

Namespace Core

    ''' <summary>
    ''' Scelta delle norme applicate a una macchina: su OK la scelta resta in dsCEM.relMacchinaNorma.
    ''' </summary>
    Public Class frmToolNorme
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The caller must set dsCEM and MacchinaGUID before showing the form, because Load reads
        ''' dsCEM.Norma and the machine's relMacchinaNorma rows.
        ''' </summary>
        Public dsCEM As cemfuDataSet
        Public MacchinaGUID As Guid = Guid.Empty
        ''' <summary>
        ''' Se True, annullando si scartano anche le modifiche non salvate di relMacchinaNorma.
        ''' </summary>
        Public flDiscardChanges As Boolean = False

        Friend WithEvents lisNorme As New CheckedListBox
        Friend WithEvents buOK As New Button
        Friend WithEvents buAnnulla As New Button

        Public Sub New()
            Me.Text = BaseApp.GetString("Seleziona norme...")
            Me.ClientSize = New Size(480, 400)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            lisNorme.SetBounds(8, 8, 464, 350)
            lisNorme.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            lisNorme.CheckOnClick = True
            ' Each item is a KeyValuePair: its Value is the text shown, and its Key keeps the
            ' norm's GUID, which OK reads back.
            lisNorme.DisplayMember = "Value"
            buOK.Text = BaseApp.GetString("OK")
            buOK.SetBounds(316, 366, 75, 26)
            buOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            buAnnulla.Text = BaseApp.GetString("Annulla")
            buAnnulla.SetBounds(397, 366, 75, 26)
            buAnnulla.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            ' Cancel, whether clicked or sent by Escape through CancelButton, closes the dialog;
            ' relMacchinaNorma stays unchanged unless flDiscardChanges is set.
            buAnnulla.DialogResult = DialogResult.Cancel
            Me.Controls.AddRange(New Control() {lisNorme, buOK, buAnnulla})
            Me.AcceptButton = buOK
            Me.CancelButton = buAnnulla
        End Sub

        ' le righe di relMacchinaNorma della macchina
        Private Function priRelazioni() As DataRow()
            ' Deleted rows are skipped because reading their fields throws, and rows with a null
            ' GUIDP_Macchina are skipped before the cast.
            Return dsCEM.relMacchinaNorma.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not r.IsNull("GUIDP_Macchina") AndAlso CType(r("GUIDP_Macchina"), Guid) = MacchinaGUID).ToArray
        End Function

        Private Sub frmToolNorme_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' The initial checks come from the machine's current relation rows in dsCEM, including
            ' rows not yet saved.
            Dim lisScelte As List(Of Guid) = priRelazioni.Where(Function(r) Not r.IsNull("GUIDP_Norma")).Select(Function(r) CType(r("GUIDP_Norma"), Guid)).ToList
            ' Norms of Tipo CKL are left out, and the IS NULL test keeps norms that have no Tipo;
            ' the list is ordered by CI.
            For Each r As DataRow In dsCEM.Norma.Select(" Tipo <> 'CKL' OR Tipo IS NULL ", " CI ASC ")
                Dim g As Guid = CType(r("GUID"), Guid)
                ' String.Concat turns a DBNull CI or DS into an empty string, so missing values
                ' show as blanks.
                Dim sTesto As String = String.Concat(r("CI"), " - ", r("DS"))
                lisNorme.Items.Add(New KeyValuePair(Of Guid, String)(g, sTesto), lisScelte.Contains(g))
            Next
        End Sub

        Private Sub buOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buOK.Click
            Dim lisScelte As New List(Of Guid)
            For Each kv As KeyValuePair(Of Guid, String) In lisNorme.CheckedItems
                lisScelte.Add(kv.Key)
            Next
            ' tolgo le norme non piu' scelte, aggiungo le nuove
            For Each r As DataRow In priRelazioni()
                ' Remove returns True only for a norm that is still checked, and takes it out of
                ' lisScelte, so only new norms remain. For example, rows A and B with A and C
                ' checked: B is deleted, A is kept and C is added. A second row for the same norm
                ' is deleted.
                If r.IsNull("GUIDP_Norma") OrElse Not lisScelte.Remove(CType(r("GUIDP_Norma"), Guid)) Then r.Delete()
            Next
            For Each g As Guid In lisScelte
                ' Nothing here saves dsCEM; the new rows stay pending in the dataset.
                Dim r As DataRow = dsCEM.relMacchinaNorma.NewRow
                r("GUID") = Guid.NewGuid
                r("GUIDP_Macchina") = MacchinaGUID
                r("GUIDP_Norma") = g
                dsCEM.relMacchinaNorma.Rows.Add(r)
            Next
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub buAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buAnnulla.Click
            ' RejectChanges undoes every pending change in the whole table, for all machines,
            ' including changes made before this dialog opened.
            If flDiscardChanges Then dsCEM.relMacchinaNorma.RejectChanges()
        End Sub

    End Class

End Namespace
