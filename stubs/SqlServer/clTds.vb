' Stand-in for SQL Server: writing TDS tokens and reading TDS typed values (MS-TDS 2.2.5, 2.2.7).

Public Class clTdsWriter

    Private ms As New MemoryStream
    Private w As New BinaryWriter(ms)

    Public Function ToArray() As Byte()
        Return ms.ToArray
    End Function

    Public Sub [Byte](ByVal b As Integer)
        w.Write(CByte(b))
    End Sub

    Public Sub [UShort](ByVal i As Integer)
        w.Write(CUShort(i))
    End Sub

    Public Sub UShortBE(ByVal i As Integer)
        w.Write(CByte(i >> 8))
        w.Write(CByte(i And &HFF))
    End Sub

    Public Sub Int(ByVal i As Integer)
        w.Write(i)
    End Sub

    Public Sub Bytes(ByVal b As Byte())
        w.Write(b)
    End Sub

    Public Sub BVarChar(ByVal s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub USVarChar(ByVal s As String)
        w.Write(CUShort(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token with a USHORT length before its body.</summary>
    Public Sub Token(ByVal bToken As Integer, ByVal corpo As clTdsWriter)
        Dim b As Byte() = corpo.ToArray
        [Byte](bToken)
        [UShort](b.Length)
        Bytes(b)
    End Sub

    Public Sub EnvChange(ByVal iTipo As Integer, ByVal sNew As String, ByVal sOld As String)
        Dim t As New clTdsWriter
        t.Byte(iTipo)
        t.BVarChar(sNew)
        t.BVarChar(sOld)
        Token(&HE3, t)
    End Sub

    Public Sub EnvChangeBytes(ByVal iTipo As Integer, ByVal bNew As Byte(), ByVal bOld As Byte())
        Dim t As New clTdsWriter
        t.Byte(iTipo)
        For Each b As Byte() In {bNew, bOld}
            If b Is Nothing Then
                t.Byte(0)
            Else
                t.Byte(b.Length)
                t.Bytes(b)
            End If
        Next
        Token(&HE3, t)
    End Sub

    ''' <summary>DONE (FD), DONEPROC (FE) or DONEINPROC (FF).</summary>
    Public Sub Done(ByVal bToken As Integer, ByVal iStatus As Integer, ByVal iCmd As Integer, ByVal lCount As Long)
        [Byte](bToken)
        [UShort](iStatus)
        [UShort](iCmd)
        w.Write(lCount)
    End Sub

    Public Sub Errore(ByVal sMsg As String)
        Dim t As New clTdsWriter
        t.Int(50000)
        t.Byte(1)
        t.Byte(16)
        t.USVarChar(sMsg)
        t.BVarChar("SqlServer")
        t.BVarChar("")
        t.Int(1)
        Token(&HAA, t)
    End Sub

    ''' <summary>COLMETADATA and one ROW per row; the values already have the column's .NET type.</summary>
    Public Sub Risultato(ByVal r As clRisultato)
        [Byte](&H81)
        [UShort](r.Colonne.Length)
        For i As Integer = 0 To r.Colonne.Length - 1
            ' Each column has user type 0 and flags that say only nullable, while SQL Server
            ' reports the column's real nullability and its identity, computed and other flags.
            Int(0)
            [UShort](1) ' nullable
            Select Case r.Tipi(i)
                Case enTipoTds.Guid : [Byte](&H24) : [Byte](16)
                Case enTipoTds.Int : [Byte](&H26) : [Byte](4)
                Case enTipoTds.BigInt : [Byte](&H26) : [Byte](8)
                Case enTipoTds.Bit : [Byte](&H68) : [Byte](1)
                Case enTipoTds.DateTime : [Byte](&H6F) : [Byte](8)
                Case enTipoTds.Float : [Byte](&H6D) : [Byte](8)
                ' Text and binary columns are always declared with the max length and sent in PLP
                ' chunks, whatever length the column has, where SQL Server declares the column's
                ' own length and sends shorter values with a plain USHORT length.
                Case enTipoTds.NVarChar : [Byte](&HE7) : [UShort](&HFFFF) : Bytes(clTdsSession.Collation)
                Case enTipoTds.VarBinary : [Byte](&HA5) : [UShort](&HFFFF)
            End Select
            BVarChar(r.Colonne(i))
        Next
        For Each v As Object() In r.Righe
            [Byte](&HD1)
            For i As Integer = 0 To v.Length - 1
                Dim x As Object = v(i)
                Dim boNull As Boolean = x Is Nothing OrElse TypeOf x Is DBNull
                Select Case r.Tipi(i)
                    Case enTipoTds.NVarChar, enTipoTds.VarBinary
                        If boNull Then
                            w.Write(-1L)
                        Else
                            Dim b As Byte() = If(TypeOf x Is Byte(), CType(x, Byte()), Encoding.Unicode.GetBytes(CStr(x)))
                            w.Write(CLng(b.Length))
                            If b.Length > 0 Then
                                Int(b.Length)
                                Bytes(b)
                            End If
                            Int(0)
                        End If
                    Case Else
                        If boNull Then
                            [Byte](0)
                            Continue For
                        End If
                        Select Case r.Tipi(i)
                            Case enTipoTds.Guid : [Byte](16) : Bytes(CType(x, Guid).ToByteArray)
                            Case enTipoTds.Int : [Byte](4) : w.Write(CInt(x))
                            Case enTipoTds.BigInt : [Byte](8) : w.Write(CLng(x))
                            Case enTipoTds.Bit : [Byte](1) : [Byte](If(CBool(x), 1, 0))
                            Case enTipoTds.Float : [Byte](8) : w.Write(CDbl(x))
                            Case enTipoTds.DateTime
                                ' days from 1900-01-01 and 1/300 s from midnight
                                Dim d As Date = CDate(x)
                                Dim iGiorni As Integer = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                                Dim lTick As Long = CLng(Math.Round(d.TimeOfDay.Ticks * 3 / 100000.0))
                                If lTick >= 25920000 Then
                                    iGiorni += 1
                                    lTick = 0
                                End If
                                [Byte](8) : Int(iGiorni) : w.Write(CUInt(lTick))
                        End Select
                End Select
            Next
        Next
    End Sub

End Class

Public Class clTdsReader

    Private b As Byte()
    Public Pos As Integer

    Public Sub New(ByVal dati As Byte())
        b = dati
    End Sub

    Public Function [Byte]() As Integer
        Pos += 1
        Return b(Pos - 1)
    End Function

    Public Function [UShort]() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(b, Pos - 2)
    End Function

    Public Function Int() As Integer
        Pos += 4
        Return BitConverter.ToInt32(b, Pos - 4)
    End Function

    Public Function Bytes(ByVal n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Buffer.BlockCopy(b, Pos, r, 0, n)
        Pos += n
        Return r
    End Function

    Public Function Ucs2(ByVal iChars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(iChars * 2))
    End Function

    Public Function Ucs2At(ByVal iOffset As Integer, ByVal iChars As Integer) As String
        Return Encoding.Unicode.GetString(b, iOffset, iChars * 2)
    End Function

    ''' <summary>A parameter: TYPE_INFO then its value, as a .NET value (DBNull for NULL).</summary>
    Public Function Valore() As Object
        Dim t As Integer = [Byte]()
        Select Case t
            Case &H1F : Return DBNull.Value
            Case &H30 : Return CByte([Byte]())
            Case &H32 : Return [Byte]() <> 0
            Case &H34 : Return BitConverter.ToInt16(Bytes(2), 0)
            Case &H38 : Return Int()
            Case &H7F : Return BitConverter.ToInt64(Bytes(8), 0)
            Case &H3B : Return CDbl(BitConverter.ToSingle(Bytes(4), 0))
            Case &H3E : Return BitConverter.ToDouble(Bytes(8), 0)
            Case &H3D : Return priDataOra(Bytes(8))
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F
                [Byte]()
                Dim n As Integer = [Byte]()
                If n = 0 Then Return DBNull.Value
                Dim v As Byte() = Bytes(n)
                Select Case t
                    Case &H24 : Return New Guid(v)
                    Case &H68 : Return v(0) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
                    Case &H6E : Return If(n = 4, BitConverter.ToInt32(v, 0), (CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000D
                    Case &H6F : Return If(n = 4, New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2)), priDataOra(v))
                    Case Else
                        Select Case n
                            Case 1 : Return CInt(v(0))
                            Case 2 : Return BitConverter.ToInt16(v, 0)
                            Case 4 : Return BitConverter.ToInt32(v, 0)
                            Case Else : Return BitConverter.ToInt64(v, 0)
                        End Select
                End Select
            Case &H6A, &H6C
                [Byte]() : [Byte]()
                Dim iScala As Integer = [Byte]()
                Dim n As Integer = [Byte]()
                If n = 0 Then Return DBNull.Value
                Dim iSegno As Integer = [Byte]()
                Dim d As Decimal = 0
                Dim v As Byte() = Bytes(n - 1)
                For i As Integer = v.Length - 1 To 0 Step -1
                    d = d * 256 + v(i)
                Next
                For i As Integer = 1 To iScala
                    d /= 10
                Next
                Return If(iSegno = 1, d, -d)
            Case &H28, &H29, &H2A, &H2B
                Dim iScala As Integer = If(t = &H28, 0, [Byte]())
                Dim n As Integer = [Byte]()
                If n = 0 Then Return DBNull.Value
                Dim v As Byte() = Bytes(n)
                Dim iOra As Integer = If(t = &H28, 0, If(t = &H2B, n - 5, If(t = &H29, n, n - 3)))
                Dim lOra As Long = 0
                For i As Integer = iOra - 1 To 0 Step -1
                    lOra = lOra * 256 + v(i)
                Next
                For i As Integer = iScala To 6
                    lOra *= 10
                Next
                If t = &H29 Then Return New TimeSpan(lOra)
                Dim iGiorni As Integer = v(iOra) Or (CInt(v(iOra + 1)) << 8) Or (CInt(v(iOra + 2)) << 16)
                Return New Date(1, 1, 1).AddDays(iGiorni).AddTicks(lOra)
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                Dim iMax As Integer = [UShort]()
                If t = &HA7 OrElse t = &HAF OrElse t = &HE7 OrElse t = &HEF Then Bytes(5)
                Dim v As Byte()
                If iMax = &HFFFF Then
                    v = priPlp()
                Else
                    Dim n As Integer = [UShort]()
                    v = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                Return priTesto(t, v)
            Case &H22, &H23, &H63
                Int()
                If t <> &H22 Then Bytes(5)
                Dim n As Integer = Int()
                Return priTesto(t, If(n = -1, Nothing, Bytes(n)))
        End Select
        Throw New NotSupportedException("Parameter type 0x" & Hex(t) & " is not supported.")
    End Function

    Private Function priPlp() As Byte()
        Dim lTot As Long = BitConverter.ToInt64(Bytes(8), 0)
        If lTot = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n As Integer = Int()
            If n = 0 Then Return ms.ToArray
            ms.Write(Bytes(n), 0, n)
        Loop
    End Function

    Private Shared Function priTesto(ByVal t As Integer, ByVal v As Byte()) As Object
        If v Is Nothing Then Return DBNull.Value
        Select Case t
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(v)
            Case &HA7, &HAF, &H23 : Return Encoding.GetEncoding(28591).GetString(v)
        End Select
        Return v
    End Function

    Private Shared Function priDataOra(ByVal v As Byte()) As Date
        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) * 10 / 3.0))
    End Function

End Class
