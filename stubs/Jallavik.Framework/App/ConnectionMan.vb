' Stand-in for the maker's framework (Jallavik.Framework.App.ConnectionMan): the database connection
' settings (server, port, database), kept in the program's settings.
Imports System.Data.SqlClient

Namespace Jallavik.Framework.App

    Public Class ConnectionMan

        Public Property Server() As String
        Public Property Port() As Integer
        Public Property Database() As String

        Public Sub New()
            With FrameworkSettings.Default
                Server = .Server
                Port = .Port
                Database = .Database
            End With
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

    End Class

End Namespace
