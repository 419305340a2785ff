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
            UI.frmGenericCredentials.Componi(Me, BaseApp.GetString("Impostazioni proxy"), FormStartPosition.CenterParent,
                                             "Indirizzo", txtAddress, "Porta", numPort, "Utente", txtUser, "Password", txtPassword)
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
