Imports System.Data.SqlClient
Imports System.IO
Imports Jallavik.Macchine.Ciclone.Data.Sql

Public Class RANUTests

    ''' <summary>
    ''' Restoring a file that is no backup fails with the server's error (shown by the program as message 150),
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
