' Stand-in for SQL Server: the SQLite side of one client connection. It translates the T-SQL the
' program sends (N'..', ISNULL, GETDATE(), NEWID(), TOP n, dbo., SET …, BACKUP/RESTORE DATABASE) and
' runs each statement on the database file. All connections share one lock: one statement at a time.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>What one statement gave: rows (Colonne not Nothing), a count, or an error.</summary>
Public Class clRisultato
    Public Colonne As String()
    Public Tipi As enTipoTds()
    Public Righe As New List(Of Object())
    Public Conteggio As Long = -1
    Public Comando As Integer     ' TDS CurCmd: &HC1 select, &HC3 insert, &HC4 delete, &HC5 update
    Public Errore As String
End Class

Public Enum enTipoTds
    Guid
    Int
    BigInt
    Bit
    DateTime
    Float
    NVarChar
    VarBinary
End Enum

Public Class clSqlite

    Private Shared mLock As New Object
    Private Shared mAperti As New List(Of clSqlite)
    Public Const FormatoData As String = "yyyy-MM-dd HH:mm:ss.fff"

    Public Database As String
    Private cnn As SqliteConnection

    Public Sub New(ByVal sDatabase As String)
        Database = sDatabase
        SyncLock mLock
            mAperti.Add(Me)
        End SyncLock
    End Sub

    Public Shared Function FileDatabase(ByVal sNome As String) As String
        Return Path.Combine(Program.DataFolder, sNome & ".db")
    End Function

    Private Function Connessione() As SqliteConnection
        If cnn Is Nothing Then
            Dim sFile As String = FileDatabase(Database)
            If Not File.Exists(sFile) Then priCrea(sFile)
            cnn = New SqliteConnection("Data Source=" & sFile & ";Version=3;")
            cnn.Open()
        End If
        Return cnn
    End Function

    Public Sub Close()
        SyncLock mLock
            priChiudi()
            mAperti.Remove(Me)
        End SyncLock
    End Sub

    Private Sub priChiudi()
        If Not cnn Is Nothing Then
            cnn.Close()
            cnn = Nothing
        End If
    End Sub

    ''' <summary>A new database from the schema script (master stays empty): its batches are split at the GO lines.</summary>
    Private Sub priCrea(ByVal sFile As String)
        Dim sTmp As String = sFile & ".new"
        If File.Exists(sTmp) Then File.Delete(sTmp)
        Using c As New SqliteConnection("Data Source=" & sTmp & ";Version=3;")
            c.Open()
            Using tr = c.BeginTransaction()
                Dim sSchema As String = If(Path.GetFileName(sFile).ToLowerInvariant = "master.db", "", File.ReadAllText(Program.SchemaFile))
                For Each sBatch As String In Regex.Split(sSchema, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    For Each s As String In SplitStatements(sBatch)
                        Using cmd As New SqliteCommand(Translate(s), c, tr)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                Next
                tr.Commit()
            End Using
        End Using
        File.Move(sTmp, sFile)
    End Sub

    ''' <summary>Runs a batch (or the text of sp_executesql with its parameters); stops at the first error.</summary>
    Public Function Execute(ByVal sSql As String, ByVal dicPar As Dictionary(Of String, Object)) As List(Of clRisultato)
        Dim lis As New List(Of clRisultato)
        SyncLock mLock
            For Each s As String In SplitStatements(sSql)
                Try
                    Dim r As clRisultato = priEsegui(s, dicPar)
                    If Not r Is Nothing Then lis.Add(r)
                Catch ex As Exception
                    ' SQLite's own message, without Mono.Data.Sqlite's "SQLite error" line
                    lis.Add(New clRisultato With {.Errore = Regex.Replace(ex.Message, "^SQLite error\r?\n", "")})
                    ' Every statement after a failing one is skipped here, while SQL Server goes
                    ' on with the rest of the batch after most statement-level errors.
                    Exit For
                End Try
            Next
        End SyncLock
        Return lis
    End Function

    ''' <summary>BEGIN, COMMIT or ROLLBACK from the client's transaction requests.</summary>
    Public Sub Transazione(ByVal sComando As String)
        SyncLock mLock
            Using cmd As New SqliteCommand(sComando, Connessione())
                cmd.ExecuteNonQuery()
            End Using
        End SyncLock
    End Sub

    Private Function priEsegui(ByVal s As String, ByVal dicPar As Dictionary(Of String, Object)) As clRisultato
        ' SET statements do nothing here and give no result, where SQL Server applies the session
        ' option they name.
        If Regex.IsMatch(s, "^\s*SET\s", RegexOptions.IgnoreCase) Then Return Nothing
        Dim m As Match = Regex.Match(s, "^\s*(BACKUP|RESTORE)\s+DATABASE\s+(?:\[?(\w+)\]?|(@\w+))\s+(?:TO|FROM)\s+DISK\s*=\s*(?:N?'((?:[^']|'')*)'|(@\w+))", RegexOptions.IgnoreCase)
        If m.Success Then
            Dim sDb As String = If(m.Groups(2).Success, m.Groups(2).Value, CStr(priParametro(dicPar, m.Groups(3).Value)))
            Dim sDisk As String = If(m.Groups(4).Success, m.Groups(4).Value.Replace("''", "'"), CStr(priParametro(dicPar, m.Groups(5).Value)))
            Dim sFile As String = FileDatabase(sDb)
            If m.Groups(1).Value.ToUpperInvariant = "BACKUP" Then
                If Not File.Exists(sFile) Then priCrea(sFile)
                File.Copy(sFile, sDisk, True)
            Else
                If Not File.Exists(sDisk) Then Throw New FileNotFoundException("Cannot open backup device '" & sDisk & "'.")
                ' a backup is a copy of a database file: one that does not start as SQLite's is refused
                Using br As New BinaryReader(File.OpenRead(sDisk))
                    If Encoding.ASCII.GetString(br.ReadBytes(16)) <> "SQLite format 3" & vbNullChar Then Throw New InvalidDataException("The media family on device '" & sDisk & "' is incorrectly formed. SQL Server cannot process this media family.")
                End Using
                ' the restore closes every connection to the database first
                For Each o As clSqlite In mAperti
                    ' Where SQL Server refuses a restore while other sessions use the database,
                    ' this closes their SQLite connections instead; each one reopens the file on
                    ' its next statement, because priChiudi clears cnn and Connessione opens it
                    ' again when it is Nothing.
                    If String.Equals(o.Database, sDb, StringComparison.OrdinalIgnoreCase) Then o.priChiudi()
                Next
                File.Copy(sDisk, sFile, True)
                If File.Exists(sFile & "-journal") Then File.Delete(sFile & "-journal")
            End If
            Return Nothing
        End If
        m = Regex.Match(s, "^\s*(BEGIN|COMMIT|ROLLBACK)(\s+TRAN(SACTION)?)?\s*$", RegexOptions.IgnoreCase)
        If m.Success Then
            Transazione(m.Groups(1).Value)
            Return Nothing
        End If

        Dim r As New clRisultato
        Select Case Regex.Match(s, "^\s*(\w+)").Groups(1).Value.ToUpperInvariant
            Case "INSERT" : r.Comando = &HC3
            Case "DELETE" : r.Comando = &HC4
            Case "UPDATE" : r.Comando = &HC5
            Case "SELECT", "WITH" : r.Comando = &HC1
        End Select
        Using cmd As New SqliteCommand(Translate(s), Connessione())
            cmd.CommandTimeout = 5
            If Not dicPar Is Nothing Then
                For Each kv In dicPar
                    cmd.Parameters.AddWithValue(kv.Key, PerSqlite(kv.Value))
                Next
            End If
            Using rd As SqliteDataReader = cmd.ExecuteReader()
                If rd.FieldCount = 0 Then
                    rd.Close()
                    If r.Comando <> 0 Then r.Conteggio = rd.RecordsAffected
                    Return r
                End If
                Dim n As Integer = rd.FieldCount
                r.Colonne = New String(n - 1) {}
                Dim sDecl(n - 1) As String
                For i As Integer = 0 To n - 1
                    r.Colonne(i) = rd.GetName(i)
                    sDecl(i) = rd.GetDataTypeName(i)
                Next
                While rd.Read()
                    Dim v(n - 1) As Object
                    rd.GetValues(v)
                    r.Righe.Add(v)
                End While
                r.Tipi = New enTipoTds(n - 1) {}
                For i As Integer = 0 To n - 1
                    r.Tipi(i) = priTipo(sDecl(i), r.Righe, i)
                    For Each v As Object() In r.Righe
                        v(i) = priConverti(v(i), r.Tipi(i))
                    Next
                Next
                r.Conteggio = r.Righe.Count
                r.Comando = &HC1
            End Using
        End Using
        Return r
    End Function

    Private Shared Function priParametro(ByVal dicPar As Dictionary(Of String, Object), ByVal sNome As String) As Object
        For Each kv In dicPar
            If String.Equals(kv.Key, sNome, StringComparison.OrdinalIgnoreCase) Then Return kv.Value
        Next
        Throw New ArgumentException("Must declare the scalar variable """ & sNome & """.")
    End Function

    ''' <summary>The TDS type of a result column: from the declared type, else from the values.</summary>
    Private Shared Function priTipo(ByVal sDecl As String, ByVal righe As List(Of Object()), ByVal i As Integer) As enTipoTds
        Dim s As String = If(sDecl, "").ToLowerInvariant
        If s.Contains("uniqueidentifier") OrElse s.Contains("guid") Then Return enTipoTds.Guid
        If s.StartsWith("bit") OrElse s.StartsWith("bool") Then Return enTipoTds.Bit
        If s.StartsWith("bigint") Then Return enTipoTds.BigInt
        If s.Contains("int") Then Return enTipoTds.Int
        ' Every declared date or time type, date, time and datetime2 included, comes back as
        ' datetime, where SQL Server keeps each of these types.
        If s.Contains("date") OrElse s.Contains("time") Then Return enTipoTds.DateTime
        ' Decimal, numeric and money columns come back as float, so as doubles, while SQL Server
        ' returns them as exact decimal or money values.
        If s.Contains("float") OrElse s.Contains("real") OrElse s.Contains("double") OrElse s.Contains("decimal") OrElse s.Contains("numeric") OrElse s.Contains("money") Then Return enTipoTds.Float
        If s.Contains("image") OrElse s.Contains("binary") OrElse s.Contains("blob") Then Return enTipoTds.VarBinary
        If s <> "" Then Return enTipoTds.NVarChar
        ' an expression: the type of its values
        Dim t As enTipoTds = enTipoTds.NVarChar
        For Each v As Object() In righe
            Select Case True
                Case TypeOf v(i) Is Long
                    If CLng(v(i)) > Integer.MaxValue OrElse CLng(v(i)) < Integer.MinValue Then Return enTipoTds.BigInt
                    t = enTipoTds.Int
                Case TypeOf v(i) Is Integer : t = enTipoTds.Int
                Case TypeOf v(i) Is Double : Return enTipoTds.Float
                Case TypeOf v(i) Is Byte() : Return enTipoTds.VarBinary
                Case TypeOf v(i) Is String : Return enTipoTds.NVarChar
            End Select
        Next
        Return t
    End Function

    ''' <summary>A stored value as the .NET type of its column.</summary>
    Private Shared Function priConverti(ByVal v As Object, ByVal t As enTipoTds) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Dim ci As CultureInfo = CultureInfo.InvariantCulture
        Select Case t
            Case enTipoTds.Guid
                If TypeOf v Is Byte() Then Return New Guid(CType(v, Byte()))
                Return If(TypeOf v Is Guid, v, New Guid(CStr(v)))
            Case enTipoTds.Int : Return Convert.ToInt32(v, ci)
            Case enTipoTds.BigInt : Return Convert.ToInt64(v, ci)
            Case enTipoTds.Bit
                If TypeOf v Is String Then Return CStr(v) = "1" OrElse String.Equals(CStr(v), "true", StringComparison.OrdinalIgnoreCase)
                Return Convert.ToBoolean(v, ci)
            Case enTipoTds.DateTime : Return If(TypeOf v Is Date, v, Date.Parse(CStr(v), ci))
            Case enTipoTds.Float : Return Convert.ToDouble(v, ci)
            Case enTipoTds.VarBinary : Return If(TypeOf v Is Byte(), v, Encoding.UTF8.GetBytes(Convert.ToString(v, ci)))
        End Select
        If TypeOf v Is Date Then Return CDate(v).ToString(FormatoData, ci)
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, ci)
    End Function

    ''' <summary>A parameter value as SQLite stores it: GUIDs lower-case text, dates text, bits 0/1.</summary>
    Public Shared Function PerSqlite(ByVal v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        Select Case True
            Case TypeOf v Is Guid : Return CType(v, Guid).ToString("D")
            Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
            Case TypeOf v Is Date : Return CDate(v).ToString(FormatoData, CultureInfo.InvariantCulture)
            Case TypeOf v Is Decimal, TypeOf v Is Single : Return CDbl(v)
        End Select
        Return v
    End Function

    ''' <summary>Splits a batch at the semicolons outside strings, names and comments.</summary>
    Public Shared Function SplitStatements(ByVal sSql As String) As List(Of String)
        Dim lis As New List(Of String)
        Dim iStart As Integer = 0
        Dim i As Integer = 0
        While i < sSql.Length
            If priInizioLiterale(sSql, i) Then
                i = priFineLiterale(sSql, i)
            ElseIf sSql(i) = ";"c Then
                lis.Add(sSql.Substring(iStart, i - iStart))
                i += 1
                iStart = i
            Else
                i += 1
            End If
        End While
        lis.Add(sSql.Substring(iStart))
        ' without the comments before each statement
        Return lis.Select(Function(s) Regex.Replace(s, "^(\s+|--[^\n]*|/\*.*?\*/)*", "", RegexOptions.Singleline)).Where(Function(s) s <> "").ToList
    End Function

    Private Shared Function priInizioLiterale(ByVal s As String, ByVal i As Integer) As Boolean
        Select Case s(i)
            Case "'"c, """"c, "["c : Return True
            Case "-"c : Return i + 1 < s.Length AndAlso s(i + 1) = "-"c
            Case "/"c : Return i + 1 < s.Length AndAlso s(i + 1) = "*"c
        End Select
        Return False
    End Function

    ''' <summary>The index just after the string, name or comment that starts at i.</summary>
    Private Shared Function priFineLiterale(ByVal s As String, ByVal i As Integer) As Integer
        Dim sFine As String
        Select Case s(i)
            Case "'"c : sFine = "'"
            Case """"c : sFine = """"
            Case "["c : sFine = "]"
            Case "-"c : sFine = vbLf
            Case Else : sFine = "*/"
        End Select
        Dim j As Integer = i + If(sFine.Length = 2 OrElse sFine = vbLf, 2, 1)
        Do
            Dim k As Integer = s.IndexOf(sFine, j, StringComparison.Ordinal)
            If k < 0 Then Return s.Length
            j = k + sFine.Length
            ' '' and ]] inside a string or a name
            If sFine.Length = 1 AndAlso sFine <> vbLf AndAlso j < s.Length AndAlso s(j) = sFine(0) Then
                j += 1
            Else
                Return j
            End If
        Loop
    End Function

    ''' <summary>T-SQL to SQLite, for one statement: the code between strings, names and comments changes.</summary>
    Public Shared Function Translate(ByVal s As String) As String
        Dim boCreate As Boolean = Regex.IsMatch(s, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase)
        Dim sb As New StringBuilder
        Dim iCode As Integer = 0
        Dim i As Integer = 0
        While i < s.Length
            If priInizioLiterale(s, i) Then
                Dim sCode As String = priCodice(s.Substring(iCode, i - iCode), boCreate)
                ' N'...' is a plain string in SQLite
                If s(i) = "'"c AndAlso Regex.IsMatch(sCode, "(^|[^\w@#$])[Nn]$") Then sCode = sCode.Substring(0, sCode.Length - 1)
                sb.Append(sCode)
                Dim j As Integer = priFineLiterale(s, i)
                If s(i) = "-"c OrElse s(i) = "/"c Then sb.Append(" ") Else sb.Append(s, i, j - i)
                i = j
                iCode = j
            Else
                i += 1
            End If
        End While
        sb.Append(priCodice(s.Substring(iCode), boCreate))
        Dim sOut As String = sb.ToString
        ' SELECT TOP n … becomes SELECT … LIMIT n
        Dim m As Match = Regex.Match(sOut, "^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s*(?:\(\s*([\w@]+)\s*\)|(\d+))\s", RegexOptions.IgnoreCase)
        If m.Success Then
            sOut = m.Groups(1).Value & sOut.Substring(m.Length) & " LIMIT " & If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
        End If
        Return sOut
    End Function

    Private Shared Function priCodice(ByVal s As String, ByVal boCreate As Boolean) As String
        s = Regex.Replace(s, "\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bLEN\s*\(", "LENGTH(", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bdbo\s*\.", "", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bWITH\s*\(\s*NOLOCK\s*\)", "", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "@@ROWCOUNT", "changes()", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
        ' SQL Server compares texts case-insensitively: so do the text columns
        If boCreate Then s = Regex.Replace(s, "\b(n?varchar|n?char|n?text|uniqueidentifier)\b(\s*\(\s*(\d+|max)\s*\))?", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase)
        Return s
    End Function

    ''' <summary>T-SQL functions SQLite lacks.</summary>
    Public Shared Sub RegisterFunctions()
        SqliteFunction.RegisterFunction(GetType(fnGetDate))
        SqliteFunction.RegisterFunction(GetType(fnNewId))
    End Sub

    <SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Private Class fnGetDate
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            ' GETDATE gives local time as text in FormatoData, to the millisecond, where SQL
            ' Server gives a datetime value.
            Return Now.ToString(FormatoData, CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="NEWID", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Private Class fnNewId
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            ' NEWID gives a lower-case text GUID, where SQL Server gives a uniqueidentifier value,
            ' so a bare SELECT NEWID() comes back as nvarchar through priTipo.
            Return Guid.NewGuid.ToString("D")
        End Function
    End Class

End Class
