<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmToolProfile
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labCartella = New System.Windows.Forms.Label()
        Me.txtCartella = New System.Windows.Forms.TextBox()
        Me.labDocumenti = New System.Windows.Forms.Label()
        Me.txtDocumenti = New System.Windows.Forms.TextBox()
        Me.buOk = New System.Windows.Forms.Button()
        Me.buCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'labCartella
        '
        Me.labCartella.AutoSize = True
        Me.labCartella.Location = New System.Drawing.Point(12, 12)
        Me.labCartella.Name = "labCartella"
        Me.labCartella.Text = "Cartella condivisa"
        '
        'txtCartella
        '
        Me.txtCartella.Location = New System.Drawing.Point(12, 30)
        Me.txtCartella.Name = "txtCartella"
        Me.txtCartella.Size = New System.Drawing.Size(400, 20)
        '
        'labDocumenti
        '
        Me.labDocumenti.AutoSize = True
        Me.labDocumenti.Location = New System.Drawing.Point(12, 60)
        Me.labDocumenti.Name = "labDocumenti"
        Me.labDocumenti.Text = "Cartella documenti"
        '
        'txtDocumenti
        '
        Me.txtDocumenti.Location = New System.Drawing.Point(12, 78)
        Me.txtDocumenti.Name = "txtDocumenti"
        Me.txtDocumenti.Size = New System.Drawing.Size(400, 20)
        '
        'buOk
        '
        Me.buOk.Location = New System.Drawing.Point(256, 112)
        Me.buOk.Name = "buOk"
        Me.buOk.Text = "OK"
        '
        'buCancel
        '
        Me.buCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buCancel.Location = New System.Drawing.Point(337, 112)
        Me.buCancel.Name = "buCancel"
        Me.buCancel.Text = "Annulla"
        '
        'frmToolProfile
        '
        Me.AcceptButton = Me.buOk
        Me.CancelButton = Me.buCancel
        Me.ClientSize = New System.Drawing.Size(424, 148)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.labCartella, Me.txtCartella, Me.labDocumenti, Me.txtDocumenti, Me.buOk, Me.buCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmToolProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Profilo file sharing"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents labCartella As System.Windows.Forms.Label
    Friend WithEvents txtCartella As System.Windows.Forms.TextBox
    Friend WithEvents labDocumenti As System.Windows.Forms.Label
    Friend WithEvents txtDocumenti As System.Windows.Forms.TextBox
    Friend WithEvents buOk As System.Windows.Forms.Button
    Friend WithEvents buCancel As System.Windows.Forms.Button
End Class
