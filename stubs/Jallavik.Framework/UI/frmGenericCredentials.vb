' Stand-in for the maker's framework (Jallavik.Framework.UI.frmGenericCredentials): asks a user name and a
' password under a prompt. Its Componi lays out the framework's other credentials and settings dialogs alike.
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.UI

    Public Class frmGenericCredentials
        Inherits Form

        Private labPrompt As New Label With {.AutoSize = True, .MaximumSize = New Size(320, 0)}
        Private txtUserName As New TextBox With {.Width = 220}
        Private txtPassword As New TextBox With {.UseSystemPasswordChar = True, .Width = 220}

        Public Sub New()
            Componi(Me, Application.ProductName, FormStartPosition.CenterScreen, Nothing, labPrompt, "Utente", txtUserName, "Password", txtPassword)
        End Sub

        ''' <summary>
        ''' Compone le finestre di credenziali e impostazioni del framework: il titolo, una riga per ogni
        ''' etichetta (tradotta) e il suo campo (etichetta Nothing: il campo su tutta la riga), poi OK e Annulla.
        ''' </summary>
        Friend Shared Sub Componi(ByVal frm As Form, ByVal sTitolo As String, ByVal posizione As FormStartPosition, ByVal ParamArray arrCampi() As Object)
            frm.Text = sTitolo
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.MaximizeBox = False
            frm.MinimizeBox = False
            frm.StartPosition = posizione
            frm.AutoSize = True
            frm.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim tbl As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .Padding = New Padding(8)}
            For i As Integer = 0 To arrCampi.Length - 1 Step 2
                If arrCampi(i) Is Nothing Then
                    tbl.Controls.Add(arrCampi(i + 1), 0, i \ 2)
                    tbl.SetColumnSpan(arrCampi(i + 1), 2)
                Else
                    tbl.Controls.Add(New Label With {.Text = BaseApp.GetString(arrCampi(i)), .AutoSize = True}, 0, i \ 2)
                    tbl.Controls.Add(arrCampi(i + 1), 1, i \ 2)
                End If
            Next
            Dim buOk As New Button With {.Text = BaseApp.GetString("OK"), .DialogResult = DialogResult.OK}
            Dim buCancel As New Button With {.Text = BaseApp.GetString("Annulla"), .DialogResult = DialogResult.Cancel}
            tbl.Controls.Add(buOk, 0, arrCampi.Length \ 2)
            tbl.Controls.Add(buCancel, 1, arrCampi.Length \ 2)
            frm.Controls.Add(tbl)
            frm.AcceptButton = buOk
            frm.CancelButton = buCancel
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
