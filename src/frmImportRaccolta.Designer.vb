<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportRaccolta
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportRaccolta))
        Me.panTitolo = New System.Windows.Forms.Panel
        Me.labJunk = New System.Windows.Forms.Label
        Me.picIco = New System.Windows.Forms.PictureBox
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.buBrowse = New System.Windows.Forms.Button
        Me.labFileError = New System.Windows.Forms.Label
        Me.cheSimulation = New System.Windows.Forms.CheckBox
        Me.buOk = New System.Windows.Forms.Button
        Me.buCancel = New System.Windows.Forms.Button
        Me.diaOpen = New System.Windows.Forms.OpenFileDialog
        Me.panTitolo.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTitolo
        '
        Me.panTitolo.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panTitolo.Controls.Add(Me.labJunk)
        Me.panTitolo.Controls.Add(Me.picIco)
        resources.ApplyResources(Me.panTitolo, "panTitolo")
        Me.panTitolo.Name = "panTitolo"
        '
        'labJunk
        '
        Me.labJunk.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.labJunk, "labJunk")
        Me.labJunk.Name = "labJunk"
        '
        'picIco
        '
        Me.picIco.BackColor = System.Drawing.Color.Transparent
        Me.picIco.BackgroundImage = My.Resources.Resources.imps32
        resources.ApplyResources(Me.picIco, "picIco")
        Me.picIco.Name = "picIco"
        '
        'txtFileName
        '
        resources.ApplyResources(Me.txtFileName, "txtFileName")
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Name = "txtFileName"
        '
        'buBrowse
        '
        resources.ApplyResources(Me.buBrowse, "buBrowse")
        Me.buBrowse.Name = "buBrowse"
        Me.buBrowse.UseVisualStyleBackColor = True
        '
        'labFileError
        '
        resources.ApplyResources(Me.labFileError, "labFileError")
        Me.labFileError.Name = "labFileError"
        '
        'cheSimulation
        '
        resources.ApplyResources(Me.cheSimulation, "cheSimulation")
        Me.cheSimulation.Name = "cheSimulation"
        '
        'buOk
        '
        resources.ApplyResources(Me.buOk, "buOk")
        Me.buOk.Name = "buOk"
        Me.buOk.UseVisualStyleBackColor = True
        '
        'buCancel
        '
        resources.ApplyResources(Me.buCancel, "buCancel")
        Me.buCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buCancel.Name = "buCancel"
        Me.buCancel.UseVisualStyleBackColor = True
        '
        'diaOpen
        '
        resources.ApplyResources(Me.diaOpen, "diaOpen")
        '
        'frmImportRaccolta
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buCancel
        Me.Controls.Add(Me.panTitolo)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.buBrowse)
        Me.Controls.Add(Me.labFileError)
        Me.Controls.Add(Me.cheSimulation)
        Me.Controls.Add(Me.buOk)
        Me.Controls.Add(Me.buCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportRaccolta"
        Me.panTitolo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panTitolo As System.Windows.Forms.Panel
    Friend WithEvents labJunk As System.Windows.Forms.Label
    Friend WithEvents picIco As System.Windows.Forms.PictureBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents buBrowse As System.Windows.Forms.Button
    Friend WithEvents labFileError As System.Windows.Forms.Label
    Friend WithEvents cheSimulation As System.Windows.Forms.CheckBox
    Friend WithEvents buOk As System.Windows.Forms.Button
    Friend WithEvents buCancel As System.Windows.Forms.Button
    Friend WithEvents diaOpen As System.Windows.Forms.OpenFileDialog
End Class
