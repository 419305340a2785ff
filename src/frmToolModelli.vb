Imports System.Data.SqlClient
Imports Jallavik.Framework.App

''' <summary>
''' Modelli di testo: nome e testo, tenuti nella tabella Modelli del database.
''' </summary>
Public Class frmToolModelli

    Private WithEvents tabModelli As New DataTable("Modelli")
    Private adpModelli As SqlDataAdapter

    Private Sub frmToolModelli_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim cnn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Modelli")
        adpModelli = New SqlDataAdapter("SELECT GUID, Nome, Testo FROM Modelli ORDER BY Nome", cnn)

        adpModelli.InsertCommand = New SqlCommand("INSERT INTO Modelli (GUID, Nome, Testo) VALUES (@GUID, @Nome, @Testo)", cnn)
        adpModelli.UpdateCommand = New SqlCommand("UPDATE Modelli SET Nome = @Nome, Testo = @Testo WHERE GUID = @GUID", cnn)
        For Each cmd As SqlCommand In New SqlCommand() {adpModelli.InsertCommand, adpModelli.UpdateCommand}
            cmd.Parameters.Add("@GUID", SqlDbType.UniqueIdentifier, 0, "GUID")
            cmd.Parameters.Add("@Nome", SqlDbType.NVarChar, 100, "Nome")
            cmd.Parameters.Add("@Testo", SqlDbType.NText, 0, "Testo")
        Next
        adpModelli.DeleteCommand = New SqlCommand("DELETE FROM Modelli WHERE GUID = @GUID", cnn)
        adpModelli.DeleteCommand.Parameters.Add("@GUID", SqlDbType.UniqueIdentifier, 0, "GUID").SourceVersion = DataRowVersion.Original

        adpModelli.Fill(tabModelli)
        priCollega()
    End Sub

    ' I modelli tornano in una griglia nuova: quella di Mono, dopo le righe in più che aggiunge, non mostra più la riga nuova
    Private Sub priCollega()
        grdModelli = Core.WinManager.frmDoc.NuovaGriglia(Me, grdModelli, tabModelli)
        grdModelli.DataSource = tabModelli
        grdModelli.Columns("GUID").Visible = False
        grdModelli.Columns("Testo").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    ' La riga aggiunta cliccando la riga nuova entra subito nella tabella, e la si scrive in una griglia nuova: quella di Mono,
    ' chiudendo la modifica della sua riga nuova, ne aggiunge un'altra mentre la toglie e si ferma
    Private Sub grdModelli_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles grdModelli.UserAddedRow
        Dim iColonna As Integer = grdModelli.CurrentCellAddress.X
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Me.BindingContext(tabModelli).EndCurrentEdit()
                                             priCollega()
                                             grdModelli.CurrentCell = grdModelli(iColonna, grdModelli.RowCount - 2)
                                             grdModelli.Focus()
                                         End Sub))
    End Sub

    ' La cella corrente si lascia prima che la riga (anche con il tasto Canc della griglia) si tolga: su una riga tolta, Mono non la lascia più
    Private Sub tabModelli_RowDeleting(sender As Object, e As DataRowChangeEventArgs) Handles tabModelli.RowDeleting
        grdModelli.CurrentCell = Nothing
    End Sub

    Private Sub tabModelli_TableNewRow(sender As Object, e As DataTableNewRowEventArgs) Handles tabModelli.TableNewRow
        e.Row("GUID") = Guid.NewGuid()
    End Sub

    Private Sub buOk_Click(sender As Object, e As EventArgs) Handles buOk.Click
        grdModelli.EndEdit()
        Me.BindingContext(tabModelli).EndCurrentEdit()
        ' le righe nuove lasciate vuote (o svuotate) nella griglia non sono modelli (staccata, la griglia di Mono non ne aggiunge altre)
        grdModelli.DataSource = Nothing
        For Each dr As DataRow In tabModelli.Select(String.Empty, String.Empty, DataViewRowState.Added)
            If dr("Nome").ToString & dr("Testo").ToString = String.Empty Then dr.Delete()
        Next
        Try
            adpModelli.Update(tabModelli)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            BaseApp.Current.EventMan.Generate(ex)
            BaseApp.Current.EventMan.Display()
            priCollega()
        End Try
    End Sub

End Class
