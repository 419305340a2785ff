' Stand-in for the maker's framework (Jallavik.Framework.UI.frmGenericCredentials): asks a user name and a
' password under a prompt.
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.UI

    Public Class frmGenericCredentials
        Inherits Form

        Private labPrompt As New Label With {.AutoSize = True, .MaximumSize = New Size(320, 0)}
        Private txtUserName As New TextBox With {.Width = 220}
        Private txtPassword As New TextBox With {.UseSystemPasswordChar = True, .Width = 220}

        Public Sub New()
            Text = Application.ProductName
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim tbl As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .Padding = New Padding(8)}
            tbl.Controls.Add(labPrompt, 0, 0)
            tbl.SetColumnSpan(labPrompt, 2)
            tbl.Controls.Add(New Label With {.Text = BaseApp.GetString("Utente"), .AutoSize = True}, 0, 1)
            tbl.Controls.Add(txtUserName, 1, 1)
            tbl.Controls.Add(New Label With {.Text = BaseApp.GetString("Password"), .AutoSize = True}, 0, 2)
            tbl.Controls.Add(txtPassword, 1, 2)
            Dim buOk As New Button With {.Text = BaseApp.GetString("OK"), .DialogResult = DialogResult.OK}
            Dim buCancel As New Button With {.Text = BaseApp.GetString("Annulla"), .DialogResult = DialogResult.Cancel}
            tbl.Controls.Add(buOk, 0, 3)
            tbl.Controls.Add(buCancel, 1, 3)
            Controls.Add(tbl)
            AcceptButton = buOk
            CancelButton = buCancel
        End Sub

        Public Property Prompt() As String
            Get
                Return labPrompt.Text
            End Get
            Set(ByVal value As String)
                labPrompt.Text = value
            End Set
        End Property

        Public Property UserName() As String
            Get
                Return txtUserName.Text
            End Get
            Set(ByVal value As String)
                txtUserName.Text = value
            End Set
        End Property

        Public Property UserNameReadOnly() As Boolean
            Get
                Return txtUserName.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                txtUserName.ReadOnly = value
            End Set
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return txtPassword.Text
            End Get
        End Property

    End Class

End Namespace
