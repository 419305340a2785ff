' Stand-in for the maker's framework (Jallavik.Framework.Users.frmEditorAutorizzazioni): edits the grants
' of a user (UtenteAutorizzazione) for each entry of the authorization library (fraAutorizzazione).
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.Users

    Public Class frmEditorAutorizzazioni
        Inherits Form

        Private WithEvents comUtente As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
        Private grdAutorizzazioni As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
        Private WithEvents buSalva As New Button With {.Dock = DockStyle.Bottom}
        Private mGrant As DataTable

        Public Sub New()
            Text = BaseApp.GetString("Autorizzazioni degli utenti")
            Size = New Size(560, 420)
            buSalva.Text = BaseApp.GetString("Salva")
            Controls.Add(grdAutorizzazioni)
            Controls.Add(comUtente)
            Controls.Add(buSalva)
            comUtente.DisplayMember = "CI"
            comUtente.ValueMember = "GUID"
            comUtente.DataSource = clUtente.Leggi("SELECT GUID, CI FROM Utente WHERE CI <> @p0 ORDER BY CI", "SYSTEM")
        End Sub

        ' Le voci della libreria con il valore concesso all'utente scelto (vuoto: il predefinito della libreria).
        Private Sub comUtente_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comUtente.SelectedIndexChanged
            If comUtente.SelectedValue Is Nothing OrElse TypeOf comUtente.SelectedValue Is DataRowView Then Return
            mGrant = clUtente.Leggi("SELECT fraAutorizzazione.ID, fraAutorizzazione.DS, fraAutorizzazione.Valore AS Predefinito, " &
                                    "(SELECT MAX(Valore) FROM UtenteAutorizzazione WHERE UtenteAutorizzazione.ID = fraAutorizzazione.ID " &
                                    "AND UtenteAutorizzazione.GUIDP_Utente = @p0 AND UtenteAutorizzazione.GUIDOggetto IS NULL) AS Valore " &
                                    "FROM fraAutorizzazione ORDER BY fraAutorizzazione.ID", comUtente.SelectedValue)
            For Each c As DataColumn In mGrant.Columns
                c.ReadOnly = c.ColumnName <> "Valore"
            Next
            grdAutorizzazioni.DataSource = mGrant
        End Sub

        Private Sub buSalva_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buSalva.Click
            If mGrant Is Nothing Then Return
            grdAutorizzazioni.EndEdit()
            Dim gUtente As Object = comUtente.SelectedValue
            For Each dr As DataRow In mGrant.Select("", "", DataViewRowState.ModifiedCurrent)
                clUtente.Esegui("DELETE FROM UtenteAutorizzazione WHERE GUIDP_Utente = @p0 AND ID = @p1 AND GUIDOggetto IS NULL", gUtente, dr("ID"))
                If Not dr.IsNull("Valore") Then
                    clUtente.Esegui("INSERT INTO UtenteAutorizzazione (GUID, GUIDP_Utente, ID, GUIDOggetto, Valore) VALUES (@p0, @p1, @p2, NULL, @p3)",
                                    Guid.NewGuid(), gUtente, dr("ID"), dr("Valore"))
                End If
            Next
            mGrant.AcceptChanges()
        End Sub

    End Class

End Namespace
