<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportMessage
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportMessage))
        Me.buOk = New System.Windows.Forms.Button
        Me.buCancel = New System.Windows.Forms.Button
        Me.cheAlways = New System.Windows.Forms.CheckBox
        Me.panMessaggio = New System.Windows.Forms.TableLayoutPanel
        Me.picExt = New System.Windows.Forms.PictureBox
        Me.labJunk1 = New System.Windows.Forms.Label
        Me.labExtObject = New System.Windows.Forms.Label
        Me.labExtObjectValue = New System.Windows.Forms.Label
        Me.labExtCI = New System.Windows.Forms.Label
        Me.labExtCIValue = New System.Windows.Forms.Label
        Me.labExtdtCreazione = New System.Windows.Forms.Label
        Me.labExtdtCreazioneValue = New System.Windows.Forms.Label
        Me.labExtdtModifica = New System.Windows.Forms.Label
        Me.labExtdtModificaValue = New System.Windows.Forms.Label
        Me.picDB = New System.Windows.Forms.PictureBox
        Me.labJunk2 = New System.Windows.Forms.Label
        Me.labDBCI = New System.Windows.Forms.Label
        Me.labDBCIValue = New System.Windows.Forms.Label
        Me.labDBdtCreazione = New System.Windows.Forms.Label
        Me.labDBdtCreazioneValue = New System.Windows.Forms.Label
        Me.labDBdtModifica = New System.Windows.Forms.Label
        Me.labDBdtModificaValue = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.opiSkip = New System.Windows.Forms.RadioButton
        Me.opiOverwrite = New System.Windows.Forms.RadioButton
        Me.opiOverwriteNew = New System.Windows.Forms.RadioButton
        Me.opiCreateCopy = New System.Windows.Forms.RadioButton
        Me.panTitolo = New System.Windows.Forms.Panel
        Me.labJunk = New System.Windows.Forms.Label
        Me.picIco = New System.Windows.Forms.PictureBox
        Me.panMessaggio.SuspendLayout()
        CType(Me.picExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.panTitolo.SuspendLayout()
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'cheAlways
        '
        resources.ApplyResources(Me.cheAlways, "cheAlways")
        Me.cheAlways.Name = "cheAlways"
        Me.cheAlways.UseVisualStyleBackColor = True
        '
        'panMessaggio
        '
        resources.ApplyResources(Me.panMessaggio, "panMessaggio")
        Me.panMessaggio.Controls.Add(Me.picExt, 0, 1)
        Me.panMessaggio.Controls.Add(Me.labJunk1, 0, 0)
        Me.panMessaggio.Controls.Add(Me.labExtObject, 1, 1)
        Me.panMessaggio.Controls.Add(Me.labExtObjectValue, 2, 1)
        Me.panMessaggio.Controls.Add(Me.labExtCI, 1, 2)
        Me.panMessaggio.Controls.Add(Me.labExtCIValue, 2, 2)
        Me.panMessaggio.Controls.Add(Me.labExtdtCreazione, 1, 3)
        Me.panMessaggio.Controls.Add(Me.labExtdtCreazioneValue, 2, 3)
        Me.panMessaggio.Controls.Add(Me.labExtdtModifica, 1, 4)
        Me.panMessaggio.Controls.Add(Me.labExtdtModificaValue, 2, 4)
        Me.panMessaggio.Controls.Add(Me.picDB, 0, 7)
        Me.panMessaggio.Controls.Add(Me.labJunk2, 0, 6)
        Me.panMessaggio.Controls.Add(Me.labDBCI, 1, 7)
        Me.panMessaggio.Controls.Add(Me.labDBCIValue, 2, 7)
        Me.panMessaggio.Controls.Add(Me.labDBdtCreazione, 1, 8)
        Me.panMessaggio.Controls.Add(Me.labDBdtCreazioneValue, 2, 8)
        Me.panMessaggio.Controls.Add(Me.labDBdtModifica, 1, 9)
        Me.panMessaggio.Controls.Add(Me.labDBdtModificaValue, 2, 9)
        Me.panMessaggio.Name = "panMessaggio"
        '
        'picExt
        '
        Me.picExt.Image = My.Resources.Resources.imps32
        resources.ApplyResources(Me.picExt, "picExt")
        Me.picExt.Name = "picExt"
        Me.panMessaggio.SetRowSpan(Me.picExt, 4)
        Me.picExt.TabStop = False
        '
        'labJunk1
        '
        resources.ApplyResources(Me.labJunk1, "labJunk1")
        Me.panMessaggio.SetColumnSpan(Me.labJunk1, 3)
        Me.labJunk1.Name = "labJunk1"
        '
        'labExtObject
        '
        resources.ApplyResources(Me.labExtObject, "labExtObject")
        Me.labExtObject.Name = "labExtObject"
        '
        'labExtObjectValue
        '
        resources.ApplyResources(Me.labExtObjectValue, "labExtObjectValue")
        Me.labExtObjectValue.Name = "labExtObjectValue"
        '
        'labExtCI
        '
        resources.ApplyResources(Me.labExtCI, "labExtCI")
        Me.labExtCI.Name = "labExtCI"
        '
        'labExtCIValue
        '
        resources.ApplyResources(Me.labExtCIValue, "labExtCIValue")
        Me.labExtCIValue.Name = "labExtCIValue"
        '
        'labExtdtCreazione
        '
        resources.ApplyResources(Me.labExtdtCreazione, "labExtdtCreazione")
        Me.labExtdtCreazione.Name = "labExtdtCreazione"
        '
        'labExtdtCreazioneValue
        '
        resources.ApplyResources(Me.labExtdtCreazioneValue, "labExtdtCreazioneValue")
        Me.labExtdtCreazioneValue.Name = "labExtdtCreazioneValue"
        '
        'labExtdtModifica
        '
        resources.ApplyResources(Me.labExtdtModifica, "labExtdtModifica")
        Me.labExtdtModifica.Name = "labExtdtModifica"
        '
        'labExtdtModificaValue
        '
        resources.ApplyResources(Me.labExtdtModificaValue, "labExtdtModificaValue")
        Me.labExtdtModificaValue.Name = "labExtdtModificaValue"
        '
        'picDB
        '
        Me.picDB.Image = My.Resources.Resources.dbs32
        resources.ApplyResources(Me.picDB, "picDB")
        Me.picDB.Name = "picDB"
        Me.panMessaggio.SetRowSpan(Me.picDB, 3)
        Me.picDB.TabStop = False
        '
        'labJunk2
        '
        resources.ApplyResources(Me.labJunk2, "labJunk2")
        Me.panMessaggio.SetColumnSpan(Me.labJunk2, 3)
        Me.labJunk2.Name = "labJunk2"
        '
        'labDBCI
        '
        resources.ApplyResources(Me.labDBCI, "labDBCI")
        Me.labDBCI.Name = "labDBCI"
        '
        'labDBCIValue
        '
        resources.ApplyResources(Me.labDBCIValue, "labDBCIValue")
        Me.labDBCIValue.Name = "labDBCIValue"
        '
        'labDBdtCreazione
        '
        resources.ApplyResources(Me.labDBdtCreazione, "labDBdtCreazione")
        Me.labDBdtCreazione.Name = "labDBdtCreazione"
        '
        'labDBdtCreazioneValue
        '
        resources.ApplyResources(Me.labDBdtCreazioneValue, "labDBdtCreazioneValue")
        Me.labDBdtCreazioneValue.Name = "labDBdtCreazioneValue"
        '
        'labDBdtModifica
        '
        resources.ApplyResources(Me.labDBdtModifica, "labDBdtModifica")
        Me.labDBdtModifica.Name = "labDBdtModifica"
        '
        'labDBdtModificaValue
        '
        resources.ApplyResources(Me.labDBdtModificaValue, "labDBdtModificaValue")
        Me.labDBdtModificaValue.Name = "labDBdtModificaValue"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.opiSkip)
        Me.GroupBox1.Controls.Add(Me.opiOverwrite)
        Me.GroupBox1.Controls.Add(Me.opiOverwriteNew)
        Me.GroupBox1.Controls.Add(Me.opiCreateCopy)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'opiSkip
        '
        resources.ApplyResources(Me.opiSkip, "opiSkip")
        Me.opiSkip.Name = "opiSkip"
        Me.opiSkip.TabStop = True
        Me.opiSkip.UseVisualStyleBackColor = True
        '
        'opiOverwrite
        '
        resources.ApplyResources(Me.opiOverwrite, "opiOverwrite")
        Me.opiOverwrite.Name = "opiOverwrite"
        Me.opiOverwrite.TabStop = True
        Me.opiOverwrite.UseVisualStyleBackColor = True
        '
        'opiOverwriteNew
        '
        resources.ApplyResources(Me.opiOverwriteNew, "opiOverwriteNew")
        Me.opiOverwriteNew.Name = "opiOverwriteNew"
        Me.opiOverwriteNew.TabStop = True
        Me.opiOverwriteNew.UseVisualStyleBackColor = True
        '
        'opiCreateCopy
        '
        resources.ApplyResources(Me.opiCreateCopy, "opiCreateCopy")
        Me.opiCreateCopy.Name = "opiCreateCopy"
        Me.opiCreateCopy.TabStop = True
        Me.opiCreateCopy.UseVisualStyleBackColor = True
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
        resources.ApplyResources(Me.picIco, "picIco")
        Me.picIco.Name = "picIco"
        Me.picIco.TabStop = False
        '
        'frmImportMessage
        '
        Me.AcceptButton = Me.buOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buCancel
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.panMessaggio)
        Me.Controls.Add(Me.cheAlways)
        Me.Controls.Add(Me.buOk)
        Me.Controls.Add(Me.buCancel)
        Me.Controls.Add(Me.panTitolo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmImportMessage"
        Me.panMessaggio.ResumeLayout(False)
        Me.panMessaggio.PerformLayout()
        CType(Me.picExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.panTitolo.ResumeLayout(False)
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents panTitolo As System.Windows.Forms.Panel
    Protected WithEvents labJunk As System.Windows.Forms.Label
    Protected WithEvents picIco As System.Windows.Forms.PictureBox
    Protected WithEvents buOk As System.Windows.Forms.Button
    Protected WithEvents buCancel As System.Windows.Forms.Button
    Friend WithEvents cheAlways As System.Windows.Forms.CheckBox
    Friend WithEvents panMessaggio As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opiCreateCopy As System.Windows.Forms.RadioButton
    Friend WithEvents opiOverwriteNew As System.Windows.Forms.RadioButton
    Friend WithEvents opiOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents opiSkip As System.Windows.Forms.RadioButton
    Friend WithEvents labJunk1 As System.Windows.Forms.Label
    Friend WithEvents labExtObject As System.Windows.Forms.Label
    Friend WithEvents labExtObjectValue As System.Windows.Forms.Label
    Friend WithEvents labExtCI As System.Windows.Forms.Label
    Friend WithEvents labExtCIValue As System.Windows.Forms.Label
    Friend WithEvents labExtdtCreazione As System.Windows.Forms.Label
    Friend WithEvents labExtdtCreazioneValue As System.Windows.Forms.Label
    Friend WithEvents labExtdtModifica As System.Windows.Forms.Label
    Friend WithEvents labExtdtModificaValue As System.Windows.Forms.Label
    Friend WithEvents labDBdtCreazioneValue As System.Windows.Forms.Label
    Friend WithEvents labJunk2 As System.Windows.Forms.Label
    Friend WithEvents labDBCI As System.Windows.Forms.Label
    Friend WithEvents labDBCIValue As System.Windows.Forms.Label
    Friend WithEvents labDBdtCreazione As System.Windows.Forms.Label
    Friend WithEvents labDBdtModifica As System.Windows.Forms.Label
    Friend WithEvents labDBdtModificaValue As System.Windows.Forms.Label
    Friend WithEvents picExt As System.Windows.Forms.PictureBox
    Friend WithEvents picDB As System.Windows.Forms.PictureBox
End Class
