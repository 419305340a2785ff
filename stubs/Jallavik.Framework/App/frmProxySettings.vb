' Stand-in for the maker's framework (Jallavik.Framework.App.frmProxySettings and BaseApp.MyProxy):
' the proxy used for web pages (address, port, credentials), kept in the settings.
Imports System.Net

Namespace Jallavik.Framework.App

    Public Class clProxy

        ''' <summary>
        ''' Il proxy delle impostazioni; senza indirizzo un WebProxy vuoto (collegamento diretto).
        ''' </summary>
        Public ReadOnly Property GetProxy() As WebProxy
            Get
                With FrameworkSettings.Default
                    If String.IsNullOrEmpty(.ProxyAddress) Then Return New WebProxy()
                    Dim p As New WebProxy(.ProxyAddress, .ProxyPort)
                    If Not String.IsNullOrEmpty(.ProxyUser) Then p.Credentials = New NetworkCredential(.ProxyUser, .ProxyPassword)
                    Return p
                End With
            End Get
        End Property

    End Class

    Partial Public Class BaseApp

        Private mMyProxy As New clProxy

        Public ReadOnly Property MyProxy() As clProxy
            Get
                Return mMyProxy
            End Get
        End Property

    End Class

    Public Class frmProxySettings
        Inherits Form

        Private txtAddress As New TextBox With {.Width = 220}
        Private numPort As New NumericUpDown With {.Minimum = 1, .Maximum = 65535, .Width = 80}
        Private txtUser As New TextBox With {.Width = 220}
        Private txtPassword As New TextBox With {.Width = 220, .UseSystemPasswordChar = True}

        Public Sub New()
            Text = BaseApp.GetString("Impostazioni proxy")
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim tbl As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .Padding = New Padding(8)}
            tbl.Controls.Add(New Label With {.Text = BaseApp.GetString("Indirizzo"), .AutoSize = True}, 0, 0)
            tbl.Controls.Add(txtAddress, 1, 0)
            tbl.Controls.Add(New Label With {.Text = BaseApp.GetString("Porta"), .AutoSize = True}, 0, 1)
            tbl.Controls.Add(numPort, 1, 1)
            tbl.Controls.Add(New Label With {.Text = BaseApp.GetString("Utente"), .AutoSize = True}, 0, 2)
            tbl.Controls.Add(txtUser, 1, 2)
            tbl.Controls.Add(New Label With {.Text = BaseApp.GetString("Password"), .AutoSize = True}, 0, 3)
            tbl.Controls.Add(txtPassword, 1, 3)
            Dim buOk As New Button With {.Text = BaseApp.GetString("OK"), .DialogResult = DialogResult.OK}
            Dim buCancel As New Button With {.Text = BaseApp.GetString("Annulla"), .DialogResult = DialogResult.Cancel}
            tbl.Controls.Add(buOk, 0, 4)
            tbl.Controls.Add(buCancel, 1, 4)
            Controls.Add(tbl)
            AcceptButton = buOk
            CancelButton = buCancel
            With FrameworkSettings.Default
                txtAddress.Text = .ProxyAddress
                numPort.Value = Math.Max(1, .ProxyPort)
                txtUser.Text = .ProxyUser
                txtPassword.Text = .ProxyPassword
            End With
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If DialogResult = DialogResult.OK Then
                With FrameworkSettings.Default
                    .ProxyAddress = txtAddress.Text.Trim
                    .ProxyPort = CInt(numPort.Value)
                    .ProxyUser = txtUser.Text.Trim
                    .ProxyPassword = txtPassword.Text
                    .Save()
                End With
            End If
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
