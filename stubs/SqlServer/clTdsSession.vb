' Stand-in for SQL Server: one client connection speaking TDS 7.4 (MS-TDS), the part Mono's managed
' SqlClient uses: PRELOGIN (no encryption), LOGIN7, SQL batches, RPC sp_executesql with typed
' parameters, transaction manager requests and attention; answers with COLMETADATA/ROW/DONE,
' ERROR+DONE, ENVCHANGE and LOGINACK tokens.
Imports System.Net.Sockets

Public Class clTdsSession

    Private cli As TcpClient
    Private st As NetworkStream
    Private iPacketSize As Integer = 4096
    Private db As clSqlite
    Private lTransazione As Long
    ' Latin1_General_CI_AS
    Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New(ByVal c As TcpClient)
        cli = c
    End Sub

    Public Sub Run()
        Try
            st = cli.GetStream()
            Do
                Dim bTipo As Byte
                Dim msg As Byte() = priLeggi(bTipo)
                If msg Is Nothing Then Exit Do
                Select Case bTipo
                    Case &H12 : priPreLogin()
                    Case &H10 : priLogin(msg)
                    Case &H1 : priBatch(msg)
                    Case &H3 : priRpc(msg)
                    Case &HE : priTransazione(msg)
                    ' An attention is acknowledged with a DONE carrying the attention flag, but
                    ' nothing is cancelled, because each request on this connection has already
                    ' been answered in full before the next packet is read; SQL Server stops the
                    ' running request.
                    Case &H6
                        Dim w As New clTdsWriter
                        w.Done(&HFD, &H20, 0, 0)
                        priInvia(w)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString)
        Finally
            If Not db Is Nothing Then db.Close()
            cli.Close()
        End Try
    End Sub

#Region " Packets "

    Private Function priLeggi(ByRef bTipo As Byte) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim h As Byte() = priLeggiN(8)
            If h Is Nothing Then Return Nothing
            bTipo = h(0)
            Dim b As Byte() = priLeggiN(((CInt(h(2)) << 8) Or h(3)) - 8)
            If b Is Nothing Then Return Nothing
            ms.Write(b, 0, b.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray
        Loop
    End Function

    Private Function priLeggiN(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim i As Integer = 0
        While i < n
            Dim k As Integer = st.Read(b, i, n - i)
            If k <= 0 Then Return Nothing
            i += k
        End While
        Return b
    End Function

    ''' <summary>Sends a tabular result (type 4) in packets of the negotiated size.</summary>
    Private Sub priInvia(ByVal w As clTdsWriter)
        Dim dati As Byte() = w.ToArray
        Dim iMax As Integer = iPacketSize - 8
        Dim iPos As Integer = 0
        Dim bId As Byte = 1
        Do
            Dim n As Integer = Math.Min(iMax, dati.Length - iPos)
            Dim boUltimo As Boolean = iPos + n >= dati.Length
            Dim p(n + 7) As Byte
            p(0) = 4
            p(1) = If(boUltimo, CByte(1), CByte(0))
            p(2) = CByte((n + 8) >> 8)
            p(3) = CByte((n + 8) And &HFF)
            p(6) = bId
            Buffer.BlockCopy(dati, iPos, p, 8, n)
            st.Write(p, 0, p.Length)
            bId = CByte((bId + 1) And &HFF)
            iPos += n
            If boUltimo Then Exit Do
        Loop
    End Sub

#End Region

#Region " Login "

    Private Sub priPreLogin()
        ' VERSION, ENCRYPTION = NOT_SUP, INSTOPT, THREADID, MARS off, terminator
        Dim w As New clTdsWriter
        Dim opz As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim iOff As Integer = opz.Length * 5 + 1
        For i As Integer = 0 To opz.Length - 1
            w.Byte(CByte(i))
            w.UShortBE(iOff)
            w.UShortBE(opz(i).Length)
            iOff += opz(i).Length
        Next
        w.Byte(&HFF)
        For Each b As Byte() In opz
            w.Bytes(b)
        Next
        priInvia(w)
    End Sub

    ''' <summary>
    ''' Only the packet size and the database name are read from LOGIN7; the user name and password
    ''' are never checked, so every login succeeds, unlike SQL Server, which authenticates them.
    ''' </summary>
    Private Sub priLogin(ByVal msg As Byte())
        Dim r As New clTdsReader(msg)
        iPacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(msg, 8)))
        Dim sDb As String = r.Ucs2At(BitConverter.ToUInt16(msg, 68), BitConverter.ToUInt16(msg, 70))
        If sDb = "" Then sDb = "master"
        db = New clSqlite(sDb)

        Dim w As New clTdsWriter
        w.EnvChange(1, sDb, "master")
        w.EnvChangeBytes(7, Collation, Nothing)
        ' LOGINACK: SQL interface, TDS 7.4, server name and version
        Dim t As New clTdsWriter
        t.Byte(1)
        t.Bytes(New Byte() {&H74, 0, 0, 4})
        t.BVarChar("Microsoft SQL Server")
        t.Bytes(New Byte() {15, 0, 7, &HD0})
        w.Token(&HAD, t)
        w.EnvChange(4, iPacketSize.ToString, "4096")
        w.Done(&HFD, 0, 0, 0)
        priInvia(w)
    End Sub

#End Region

#Region " Requests "

    ''' <summary>The SQL text after ALL_HEADERS.</summary>
    Private Sub priBatch(ByVal msg As Byte())
        Dim iHeaders As Integer = BitConverter.ToInt32(msg, 0)
        Dim sSql As String = Encoding.Unicode.GetString(msg, iHeaders, msg.Length - iHeaders)
        Dim w As New clTdsWriter
        priRisultati(w, db.Execute(sSql, Nothing), False)
        priInvia(w)
    End Sub

    ''' <summary>RPC: only sp_executesql (id 10), its text, its declarations and the typed parameters.</summary>
    Private Sub priRpc(ByVal msg As Byte())
        Dim r As New clTdsReader(msg)
        r.Pos = BitConverter.ToInt32(msg, 0)
        Dim iNome As Integer = r.UShort()
        Dim sProc As String
        If iNome = &HFFFF Then
            Dim iId As Integer = r.UShort()
            sProc = If(iId = 10, "sp_executesql", "#" & iId)
        Else
            sProc = r.Ucs2(iNome)
        End If
        r.UShort() ' option flags
        Dim w As New clTdsWriter
        ' Every procedure except sp_executesql gets this not-found error, even one that exists in
        ' the database; SQL Server would run it.
        If Not String.Equals(sProc, "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            w.Errore("Could not find stored procedure '" & sProc & "'.")
            w.Done(&HFE, 2, 0, 0)
            priInvia(w)
            Return
        End If
        Dim lisVal As New List(Of Object)
        Dim dicPar As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        While r.Pos < msg.Length AndAlso msg(r.Pos) <> &H80 AndAlso msg(r.Pos) <> &HFF
            Dim sNome As String = r.Ucs2(r.Byte())
            r.Byte() ' status
            Dim v As Object = r.Valore()
            If lisVal.Count < 2 Then lisVal.Add(v) Else dicPar(sNome) = v
        End While
        priRisultati(w, db.Execute(CStr(lisVal(0)), dicPar), True)
        priInvia(w)
    End Sub

    ''' <summary>Transaction manager: begin (5), commit (7), rollback (8).</summary>
    Private Sub priTransazione(ByVal msg As Byte())
        Dim iTipo As Integer = BitConverter.ToUInt16(msg, BitConverter.ToInt32(msg, 0))
        Dim w As New clTdsWriter
        Try
            Dim lOld As Long = lTransazione
            ' Transaction manager requests of other types, such as a savepoint, are answered with
            ' a bare DONE and change nothing, whereas SQL Server acts on them.
            Select Case iTipo
                Case 5
                    db.Transazione("BEGIN")
                    lTransazione += 1
                    w.EnvChangeBytes(8, BitConverter.GetBytes(lTransazione), Nothing)
                Case 7, 8
                    db.Transazione(If(iTipo = 7, "COMMIT", "ROLLBACK"))
                    w.EnvChangeBytes(If(iTipo = 7, 9, 10), Nothing, BitConverter.GetBytes(lOld))
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            w.Errore(ex.Message)
            w.Done(&HFD, 2, 0, 0)
        End Try
        priInvia(w)
    End Sub

    ''' <summary>Each statement's rows or count, DONE (batch) or DONEINPROC then DONEPROC (RPC).</summary>
    Private Sub priRisultati(ByVal w As clTdsWriter, ByVal lis As List(Of clRisultato), ByVal boRpc As Boolean)
        Dim boErrore As Boolean = False
        For i As Integer = 0 To lis.Count - 1
            Dim r As clRisultato = lis(i)
            Dim iMore As Integer = If(boRpc OrElse i < lis.Count - 1, 1, 0)
            If Not r.Errore Is Nothing Then
                w.Errore(r.Errore)
                If Not boRpc Then w.Done(&HFD, 2, 0, 0)
                boErrore = True
                Continue For
            End If
            If Not r.Colonne Is Nothing Then w.Risultato(r)
            w.Done(If(boRpc, &HFF, &HFD), iMore Or If(r.Conteggio >= 0, &H10, 0), r.Comando, Math.Max(0, r.Conteggio))
        Next
        If boRpc Then
            If Not boErrore Then
                w.Byte(&H79)
                w.Int(0)
            End If
            w.Done(&HFE, If(boErrore, 2, 0), 0, 0)
        ElseIf lis.Count = 0 Then
            w.Done(&HFD, 0, 0, 0)
        End If
    End Sub

#End Region

End Class
