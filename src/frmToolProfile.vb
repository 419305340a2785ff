''' <summary>
''' Profilo di file sharing: la cartella condivisa e la cartella documenti che il file sharing sincronizza,
''' salvate nelle impostazioni.
''' </summary>
Public Class frmToolProfile

    Private Sub frmToolProfile_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtCartella.Text = My.Settings.FileSharingCartella
        txtDocumenti.Text = Core.Files.Sharing.clFileSharingConnectionManager.CartellaDocumenti
    End Sub

    Private Sub buOk_Click(sender As Object, e As EventArgs) Handles buOk.Click
        My.Settings.FileSharingCartella = txtCartella.Text.Trim()
        My.Settings.FileSharingDocumenti = txtDocumenti.Text.Trim()
        My.Settings.Save()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
