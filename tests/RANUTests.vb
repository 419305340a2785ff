Imports System.Data.SqlClient
Imports System.IO
Imports Jallavik.Framework.App
Imports Jallavik.Macchine.Ciclone.Data.Sql

Public Class RANUTests

    <Fact>
    Public Sub RestoreBringsBackTheBackup()
        TestApp.Start()
        Dim g As Guid = Guid.NewGuid
        Dim sFile As String = Path.Combine(Path.GetTempPath(), g.ToString & ".BAK")
        Try
            Esegui("INSERT INTO Azienda (GUID, RagioneSociale) VALUES (@GUID, N'Prima')", g)
            Assert.True(New clRANU().BackupDatabase(sFile))
            Esegui("UPDATE Azienda SET RagioneSociale = N'Dopo' WHERE GUID = @GUID", g)
            Assert.True(New clRANU().RestoreDatabase(sFile))
            Assert.Equal("Prima", Esegui("SELECT RagioneSociale FROM Azienda WHERE GUID = @GUID", g))
        Finally
            Esegui("DELETE FROM Azienda WHERE GUID = @GUID", g)
            File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub RestoreFromAMissingFileFailsWithTheServersMessage()
        TestApp.Start()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".BAK")
        Dim ex As SqlException = Assert.Throws(Of SqlException)(Function() New clRANU().RestoreDatabase(sFile))
        Assert.Contains(sFile, ex.Message)
        Assert.Equal(4, Esegui("SELECT COUNT(*) FROM fraGlobalGUID", Guid.Empty))
    End Sub

    Private Function Esegui(ByVal sCom As String, ByVal g As Guid) As Object
        Using cnn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Tests")
            cnn.Open()
            Using cmd As New SqlCommand(sCom, cnn)
                cmd.Parameters.AddWithValue("@GUID", g)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Item 2: restoring a file that is no backup fails with the server's error (shown by the program as message 150),
    ''' and the database stays.
    ''' </summary>
    <Fact>
    Public Sub RestoreOfAFileThatIsNoBackupFailsAndTheDatabaseStays()
        TestApp.Start()
        Dim sFile As String = Path.GetTempFileName
        File.WriteAllText(sFile, "non sono un backup")
        Dim iGUID As Integer = CInt(MainWindow.Scalar("SELECT COUNT(*) FROM fraGlobalGUID"))
        Try
            Assert.Throws(Of SqlException)(Function() New clRANU().RestoreDatabase(sFile))
            Assert.Equal(iGUID, CInt(MainWindow.Scalar("SELECT COUNT(*) FROM fraGlobalGUID")))
        Finally
            File.Delete(sFile)
        End Try
    End Sub

End Class
