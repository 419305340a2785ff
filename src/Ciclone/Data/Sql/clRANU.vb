Imports System.Data.SqlClient
Imports Jallavik.Framework.App

Namespace Ciclone.Data.Sql

    ''' <summary>
    ''' Backup e ripristino del database del programma: BACKUP/RESTORE DATABASE sul server delle
    ''' impostazioni di connessione (ConnectionMan), con il nome del database e il file come parametri.
    ''' Un errore arriva al chiamante come eccezione.
    ''' </summary>
    Public Class clRANU

        Public Sub New()
        End Sub

        Public Function BackupDatabase(ByVal sFile As String) As Boolean
            Return priEsegui("BACKUP DATABASE @Database TO DISK = @File WITH INIT", sFile)
        End Function

        Public Function RestoreDatabase(ByVal sFile As String) As Boolean
            Return priEsegui("RESTORE DATABASE @Database FROM DISK = @File WITH REPLACE", sFile)
        End Function

        Private Function priEsegui(ByVal sCom As String, ByVal sFile As String) As Boolean
            Dim csb As New SqlConnectionStringBuilder(BaseApp.Current.ConnectionMan.MyConnection("RANU").ConnectionString)
            Dim sDatabase As String = csb.InitialCatalog
            ' da master: il database non resta in uso durante il ripristino
            csb.InitialCatalog = "master"
            Using cnn As New SqlConnection(csb.ConnectionString)
                cnn.Open()
                Using cmd As New SqlCommand(sCom, cnn)
                    cmd.CommandTimeout = 0
                    cmd.Parameters.AddWithValue("@Database", sDatabase)
                    cmd.Parameters.AddWithValue("@File", sFile)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        End Function

    End Class

End Namespace
