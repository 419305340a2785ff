' Stand-in for the maker's framework (Jallavik.Framework.App.ConnectionMan): the database connection
' settings (server, port, database): defaults in the program's settings, saved in the registry.
Imports System.Data.SqlClient

Namespace Jallavik.Framework.App

    Public Class ConnectionMan

        Private Const REG_KEY As String = "Software\Jallavik\Connection"

        Public Property Server() As String
        Public Property Port() As Integer
        Public Property Database() As String

        Public Sub New()
            With FrameworkSettings.Default
                Server = .Server
                Port = .Port
                Database = .Database
            End With
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_KEY)
                If k IsNot Nothing Then
                    Server = CStr(k.GetValue("Server", Server))
                    Port = CInt(k.GetValue("Port", Port))
                    Database = CStr(k.GetValue("Database", Database))
                End If
            End Using
            ' the start script and the tests name the port on which they started the database server
            Dim sPort As String = Environment.GetEnvironmentVariable("JALLAVIK_SQL_PORT")
            If Not String.IsNullOrEmpty(sPort) Then Port = CInt(sPort)
        End Sub

        ''' <summary>
        ''' Una nuova connessione (chiusa) al database; sName dice chi la usa.
        ''' </summary>
        Public Function MyConnection(Optional ByVal sName As String = "") As SqlConnection
            Dim csb As New SqlConnectionStringBuilder()
            csb.DataSource = Server & "," & Port
            csb.InitialCatalog = Database
            csb.IntegratedSecurity = False
            csb.UserID = "cemfu"
            csb.Password = "cemfu"
            csb.Pooling = False
            csb.ApplicationName = ("Jallavik " & sName).Trim()
            Return New SqlConnection(csb.ConnectionString)
        End Function

        ''' <summary>
        ''' True se il database è un file locale: i collegamenti di ConnectionMan vanno sempre a un server.
        ''' </summary>
        Public ReadOnly Property CheckDatabaseFile() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Mostra la finestra delle impostazioni di collegamento (server, porta, database).
        ''' </summary>
        Public Function LoadFromWindow() As DialogResult
            Using frm As New Form
                Dim txtServer As New TextBox With {.Width = 220, .Text = Server}
                Dim numPort As New NumericUpDown With {.Minimum = 1, .Maximum = 65535, .Width = 80, .Value = Math.Max(1, Port)}
                Dim txtDatabase As New TextBox With {.Width = 220, .Text = Database}
                UI.frmGenericCredentials.Componi(frm, BaseApp.GetString("Impostazioni di collegamento"), FormStartPosition.CenterParent,
                                                 "Server", txtServer, "Porta", numPort, "Database", txtDatabase)
                Dim r As DialogResult = frm.ShowDialog()
                If r = DialogResult.OK Then
                    Server = txtServer.Text.Trim
                    Port = CInt(numPort.Value)
                    Database = txtDatabase.Text.Trim
                End If
                Return r
            End Using
        End Function

        ''' <summary>
        ''' Conserva le impostazioni di collegamento nel registro, da cui New le rilegge.
        ''' </summary>
        Public Sub SaveToRegistry()
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_KEY)
                k.SetValue("Server", Server)
                k.SetValue("Port", Port)
                k.SetValue("Database", Database)
            End Using
        End Sub

    End Class

End Namespace
