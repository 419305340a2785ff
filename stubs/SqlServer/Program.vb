' Stand-in for SQL Server: a plain TDS 7.4 server, enough for Mono's managed SqlClient, that runs the
' statements on SQLite (Mono.Data.Sqlite), one file <database>.db per database in the data folder.
' A missing database is created from cemfu.sql (src/Database). It is not SQL Server: it translates
' only the T-SQL the program sends (see clSqlite).
' Use: SqlServer.exe <port, 0 = any free port> <data folder> [schema.sql]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program

    Public DataFolder As String
    Public SchemaFile As String

    Public Sub Main(ByVal args() As String)
        Dim iPort As Integer = If(args.Length > 0, CInt(args(0)), 14330)
        DataFolder = Path.GetFullPath(If(args.Length > 1, args(1), "data"))
        SchemaFile = If(args.Length > 2, args(2), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cemfu.sql"))
        Directory.CreateDirectory(DataFolder)
        clSqlite.RegisterFunctions()

        Dim lis As New TcpListener(IPAddress.Loopback, iPort)
        lis.Start()
        Console.WriteLine("SqlServer listening on 127.0.0.1:" & CType(lis.LocalEndpoint, IPEndPoint).Port & " data " & DataFolder)
        Console.Out.Flush()
        Do
            Dim cli As TcpClient = lis.AcceptTcpClient()
            Dim th As New Thread(AddressOf New clTdsSession(cli).Run)
            th.IsBackground = True
            th.Start()
        Loop
    End Sub

End Module
