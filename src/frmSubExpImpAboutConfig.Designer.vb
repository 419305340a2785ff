<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubExpImpAboutConfig
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubExpImpAboutConfig))
        Me.buOk = New System.Windows.Forms.Button()
        Me.buCancel = New System.Windows.Forms.Button()
        Me.panTitolo = New System.Windows.Forms.Panel()
        Me.labJunk = New System.Windows.Forms.Label()
        Me.picIco = New System.Windows.Forms.PictureBox()
        Me.panMain = New System.Windows.Forms.TableLayoutPanel()
        Me.opiGlobalScope = New System.Windows.Forms.RadioButton()
        Me.opiUserScope = New System.Windows.Forms.RadioButton()
        Me.lisConfig = New System.Windows.Forms.CheckedListBox()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.labValue = New System.Windows.Forms.Label()
        Me.labNota = New System.Windows.Forms.Label()
        Me.panTitolo.SuspendLayout()
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'buOk
        '
        resources.ApplyResources(Me.buOk, "buOk")
        Me.buOk.DialogResult = System.Windows.Forms.DialogResult.OK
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
        'panTitolo
        '
        Me.panTitolo.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panTitolo.Controls.Add(Me.labJunk)
        Me.panTitolo.Controls.Add(Me.picIco)
        resources.ApplyResources(Me.panTitolo, "panTitolo")
        Me.panTitolo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.panTitolo.Name = "panTitolo"
        '
        'labJunk
        '
        resources.ApplyResources(Me.labJunk, "labJunk")
        Me.labJunk.BackColor = System.Drawing.Color.Transparent
        Me.labJunk.Name = "labJunk"
        '
        'picIco
        '
        Me.picIco.BackColor = System.Drawing.Color.Transparent
        Me.picIco.BackgroundImage = My.Resources.Resources.autSistemas32
        resources.ApplyResources(Me.picIco, "picIco")
        Me.picIco.Name = "picIco"
        Me.picIco.TabStop = False
        '
        'panMain
        '
        resources.ApplyResources(Me.panMain, "panMain")
        Me.panMain.Controls.Add(Me.opiGlobalScope, 0, 0)
        Me.panMain.Controls.Add(Me.opiUserScope, 1, 0)
        Me.panMain.Controls.Add(Me.lisConfig, 0, 1)
        Me.panMain.Controls.Add(Me.txtValue, 0, 3)
        Me.panMain.Controls.Add(Me.labValue, 0, 2)
        Me.panMain.Controls.Add(Me.labNota, 0, 4)
        Me.panMain.Name = "panMain"
        '
        'opiGlobalScope
        '
        resources.ApplyResources(Me.opiGlobalScope, "opiGlobalScope")
        Me.opiGlobalScope.Checked = True
        Me.opiGlobalScope.Name = "opiGlobalScope"
        Me.opiGlobalScope.TabStop = True
        Me.opiGlobalScope.UseVisualStyleBackColor = True
        '
        'opiUserScope
        '
        resources.ApplyResources(Me.opiUserScope, "opiUserScope")
        Me.opiUserScope.Name = "opiUserScope"
        Me.opiUserScope.UseVisualStyleBackColor = True
        '
        'lisConfig
        '
        Me.lisConfig.CheckOnClick = True
        Me.panMain.SetColumnSpan(Me.lisConfig, 2)
        resources.ApplyResources(Me.lisConfig, "lisConfig")
        Me.lisConfig.FormattingEnabled = True
        Me.lisConfig.Name = "lisConfig"
        '
        'txtValue
        '
        Me.panMain.SetColumnSpan(Me.txtValue, 2)
        resources.ApplyResources(Me.txtValue, "txtValue")
        Me.txtValue.Name = "txtValue"
        '
        'labValue
        '
        resources.ApplyResources(Me.labValue, "labValue")
        Me.panMain.SetColumnSpan(Me.labValue, 2)
        Me.labValue.Name = "labValue"
        Me.labValue.Tag = StringRes.TEA
        '
        'labNota
        '
        resources.ApplyResources(Me.labNota, "labNota")
        Me.panMain.SetColumnSpan(Me.labNota, 2)
        Me.labNota.Name = "labNota"
        '
        'frmSubExpImpAboutConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buCancel
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.panTitolo)
        Me.Controls.Add(Me.buOk)
        Me.Controls.Add(Me.buCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSubExpImpAboutConfig"
        Me.panTitolo.ResumeLayout(False)
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panMain.ResumeLayout(False)
        Me.panMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents buOk As System.Windows.Forms.Button
    Protected WithEvents buCancel As System.Windows.Forms.Button
    Protected WithEvents panTitolo As System.Windows.Forms.Panel
    Protected WithEvents labJunk As System.Windows.Forms.Label
    Protected WithEvents picIco As System.Windows.Forms.PictureBox
    Friend WithEvents panMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents opiGlobalScope As System.Windows.Forms.RadioButton
    Friend WithEvents opiUserScope As System.Windows.Forms.RadioButton
    Friend WithEvents lisConfig As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents labValue As System.Windows.Forms.Label
    Friend WithEvents labNota As System.Windows.Forms.Label
End Class
