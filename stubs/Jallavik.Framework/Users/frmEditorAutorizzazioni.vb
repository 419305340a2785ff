' Stand-in for the maker's framework (Jallavik.Framework.Users.frmEditorAutorizzazioni): the editor of the
' users' authorizations; for the chosen user, the value (0 Mai .. 255 Sempre) of each authorization of the
' library for all objects, saved in UtenteAutorizzazione.
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.Users

    Public Class frmEditorAutorizzazioni
        Inherits Form

        Private WithEvents comUtente As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
        Private grdAut As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
        Private WithEvents buSalva As New Button With {.Dock = DockStyle.Bottom}
        Private mAut As DataTable

        Public Sub New()
            Text = BaseApp.GetString("Editor autorizzazioni")
            Size = New Size(520, 400)
            buSalva.Text = BaseApp.GetString("Salva")
            Controls.Add(grdAut)
            Controls.Add(comUtente)
            Controls.Add(buSalva)
            comUtente.DisplayMember = "CI"
            comUtente.ValueMember = "GUID"
            comUtente.DataSource = clUtente.Leggi("SELECT GUID, CI FROM Utente WHERE CI <> @p0 ORDER BY CI", "SYSTEM")
        End Sub

        ''' <summary>
        ''' Le autorizzazioni della libreria con il valore dell'utente scelto (il predefinito se non ne ha uno).
        ''' </summary>
        Private Sub comUtente_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comUtente.SelectedIndexChanged
            If Not TypeOf comUtente.SelectedValue Is Guid Then Return
            mAut = clUtente.Leggi("SELECT f.ID, f.CI, f.DS, ISNULL(u.Valore, f.Valore) AS Valore FROM fraAutorizzazione f " &
                                  "LEFT JOIN UtenteAutorizzazione u ON u.ID = f.ID AND u.GUIDOggetto IS NULL AND u.GUIDP_Utente = @p0 ORDER BY f.ID", comUtente.SelectedValue)
            grdAut.DataSource = mAut
            For Each c As DataGridViewColumn In grdAut.Columns
                c.ReadOnly = c.Name <> "Valore"
            Next
        End Sub

        Private Sub buSalva_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buSalva.Click
            If mAut Is Nothing Then Return
            grdAut.EndEdit()
            Dim g As Guid = CType(comUtente.SelectedValue, Guid)
            For Each dr As DataRow In mAut.Select("", "", DataViewRowState.ModifiedCurrent)
                clUtente.Esegui("DELETE FROM UtenteAutorizzazione WHERE GUIDP_Utente = @p0 AND ID = @p1 AND GUIDOggetto IS NULL", g, dr("ID"))
                clUtente.Esegui("INSERT INTO UtenteAutorizzazione (GUID, GUIDP_Utente, ID, GUIDOggetto, Valore) VALUES (@p0, @p1, @p2, NULL, @p3)",
                                Guid.NewGuid(), g, dr("ID"), Math.Max(0, Math.Min(255, CInt(dr("Valore")))))
            Next
            mAut.AcceptChanges()
        End Sub

    End Class

End Namespace
