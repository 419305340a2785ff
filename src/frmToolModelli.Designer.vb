<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmToolModelli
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
        Me.grdModelli = New System.Windows.Forms.DataGridView()
        Me.panBottoni = New System.Windows.Forms.FlowLayoutPanel()
        Me.buCancel = New System.Windows.Forms.Button()
        Me.buOk = New System.Windows.Forms.Button()
        CType(Me.grdModelli, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panBottoni.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdModelli
        '
        Me.grdModelli.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdModelli.Name = "grdModelli"
        '
        'panBottoni
        '
        Me.panBottoni.Controls.Add(Me.buCancel)
        Me.panBottoni.Controls.Add(Me.buOk)
        Me.panBottoni.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panBottoni.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.panBottoni.Height = 36
        Me.panBottoni.Name = "panBottoni"
        '
        'buCancel
        '
        Me.buCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buCancel.Name = "buCancel"
        Me.buCancel.Text = "Annulla"
        '
        'buOk
        '
        Me.buOk.Name = "buOk"
        Me.buOk.Text = "OK"
        '
        'frmToolModelli
        '
        Me.AcceptButton = Me.buOk
        Me.CancelButton = Me.buCancel
        Me.ClientSize = New System.Drawing.Size(560, 380)
        Me.Controls.Add(Me.grdModelli)
        Me.Controls.Add(Me.panBottoni)
        Me.Name = "frmToolModelli"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Modelli di testo"
        CType(Me.grdModelli, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panBottoni.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents grdModelli As System.Windows.Forms.DataGridView
    Friend WithEvents panBottoni As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents buCancel As System.Windows.Forms.Button
    Friend WithEvents buOk As System.Windows.Forms.Button
End Class
