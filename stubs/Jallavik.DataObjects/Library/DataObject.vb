' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library.DataObject): one object of the
' definitions. Each of its commands names the tables it fills, with their SQL (parameter @KeyValue), or
' saves; Update writes the changed rows by key and keeps each object's Statistiche row.
Imports System.Data.SqlClient
Imports System.Xml
Imports Jallavik.Framework
Imports Jallavik.Framework.App

Namespace Jallavik.DataObjects.Library

    Public Class DataObject
        Implements IDataObject(Of DataSet)

        Private Const STATISTICHE As String = "Statistiche"

        Private mFactory As String
        Private xmlOggetto As XmlElement

        Friend Sub New(ByVal sFactory As String, ByVal el As XmlElement)
            mFactory = sFactory
            xmlOggetto = el
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return xmlOggetto.GetAttribute("Name")
            End Get
        End Property

        ''' <summary>
        ''' Le tabelle del comando nelle definizioni, con il loro SQL ("" per quelle che salva).
        ''' </summary>
        Private Function priTabelle(ByVal sCommand As String) As List(Of KeyValuePair(Of String, String))
            For Each el As XmlElement In xmlOggetto.SelectNodes("Command")
                If String.Equals(el.GetAttribute("Name"), sCommand, StringComparison.OrdinalIgnoreCase) Then
                    Return (From t As XmlElement In el.SelectNodes("Table") Select New KeyValuePair(Of String, String)(t.GetAttribute("Name"), t.InnerText.Trim)).ToList
                End If
            Next
            Throw New ArgumentException(String.Format("Il comando {0} non e' definito per {1}.", sCommand, Name))
        End Function

        ''' <summary>
        ''' Le tabelle su cui il comando lavora: le sue ChildTables che le definizioni conoscono, o tutte
        ''' quelle delle definizioni se non ne nomina.
        ''' </summary>
        Private Function priTabelleComando(ByVal cmd As DataObjectCommand) As List(Of KeyValuePair(Of String, String))
            Dim lis As List(Of KeyValuePair(Of String, String)) = priTabelle(cmd.Name)
            If cmd.ChildTables.Count = 0 Then Return lis
            Dim res As New List(Of KeyValuePair(Of String, String))
            For Each sTable As String In cmd.ChildTables
                Dim i As Integer = lis.FindIndex(Function(t) String.Equals(t.Key, sTable, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New ArgumentException(String.Format("Il comando {0} di {1} non tratta la tabella {2}.", cmd.Name, Name, sTable))
                res.Add(lis(i))
            Next
            Return res
        End Function

        Private Function priConnessione() As SqlConnection
            Return BaseApp.Current.ConnectionMan.MyConnection(mFactory & "." & Name)
        End Function

        Private Shared Function priParametro(ByVal sName As String, ByVal oValue As Object, ByVal tipo As Type) As SqlParameter
            Dim p As New SqlParameter(sName, If(oValue, DBNull.Value))
            If tipo Is GetType(Guid) Then
                p.SqlDbType = SqlDbType.UniqueIdentifier
            ElseIf tipo Is GetType(Byte()) Then
                p.SqlDbType = SqlDbType.Image
            ElseIf tipo Is GetType(String) Then
                p.SqlDbType = SqlDbType.NVarChar
            ElseIf tipo Is GetType(DateTime) Then
                p.SqlDbType = SqlDbType.DateTime
            ElseIf tipo Is GetType(Boolean) Then
                p.SqlDbType = SqlDbType.Bit
            ElseIf tipo Is GetType(Integer) Then
                p.SqlDbType = SqlDbType.Int
            End If
            Return p
        End Function

        Public Sub Fill(ByVal ds As DataSet, ByVal cmd As DataObjectCommand) Implements IDataObject(Of DataSet).Fill
            Dim n As Integer = 0
            Using cn As SqlConnection = priConnessione()
                For Each t As KeyValuePair(Of String, String) In priTabelleComando(cmd)
                    Dim par As DataObjectLoadParameters = cmd.priLoadParameters(t.Key)
                    Dim boNuova As Boolean = Not ds.Tables.Contains(t.Key)
                    Dim dt As DataTable = If(boNuova, ds.Tables.Add(t.Key), ds.Tables(t.Key))
                    If par.ClearBeforeFill Then dt.Clear()
                    Using sc As New SqlCommand(t.Value, cn)
                        If t.Value.Contains("@KeyValue") Then sc.Parameters.Add(priParametro("@KeyValue", cmd.KeyValue, If(cmd.KeyValue Is Nothing, GetType(Guid), cmd.KeyValue.GetType)))
                        Using da As New SqlDataAdapter(sc)
                            da.FillLoadOption = par.FillLoadOption
                            n += da.Fill(dt)
                        End Using
                    End Using
                    ' una tabella che il DataSet non aveva riceve la sua chiave
                    If boNuova AndAlso dt.Columns.Contains("GUID") Then dt.PrimaryKey = New DataColumn() {dt.Columns("GUID")}
                Next
            End Using
            cmd.ReturnValue = n
            ' chi chiama rilegge dal comando anche la chiave con cui e' girato: Guid vuoto se non ne aveva
            If cmd.KeyValue Is Nothing Then cmd.KeyValue = Guid.Empty
        End Sub

        Public Sub Update(ByVal ds As DataSet, ByVal cmd As DataObjectCommand) Implements IDataObject(Of DataSet).Update
            Dim lisComando As List(Of String) = (From t In priTabelleComando(cmd) Select t.Key).ToList
            Dim lisTabelle As List(Of String) = (From t In lisComando Where ds.Tables.Contains(t) AndAlso Not String.Equals(t, STATISTICHE, StringComparison.OrdinalIgnoreCase) Select ds.Tables(t).TableName).ToList
            Dim n As Integer = 0
            Using cn As SqlConnection = priConnessione()
                cn.Open()
                ' le Statistiche delle righe cambiate prima, salvate dopo le tabelle
                If lisComando.Contains(STATISTICHE, StringComparer.OrdinalIgnoreCase) Then
                    For Each sTable As String In lisTabelle
                        priStatistiche(cn, ds, ds.Tables(sTable))
                    Next
                    If ds.Tables.Contains(STATISTICHE) Then lisTabelle.Add(STATISTICHE)
                End If
                For Each sTable As String In lisTabelle
                    n += priSalva(cn, ds.Tables(sTable))
                Next
            End Using
            cmd.ReturnValue = n
        End Sub

        Public Sub Execute(ByVal ds As DataSet, ByVal cmd As DataObjectCommand) Implements IDataObject(Of DataSet).Execute
            If Not cmd.OnExecute(ds) Then Fill(ds, cmd)
        End Sub

        ''' <summary>
        ''' Scrive le righe aggiunte, modificate ed eliminate della tabella per chiave; rende quante.
        ''' </summary>
        Private Function priSalva(ByVal cn As SqlConnection, ByVal dt As DataTable) As Integer
            Dim arrChiave() As DataColumn = If(dt.PrimaryKey.Length > 0, dt.PrimaryKey, New DataColumn() {dt.Columns("GUID")})
            Dim arrColonne() As DataColumn = (From c As DataColumn In dt.Columns Where c.Expression = String.Empty).ToArray
            Dim arrRighe() As DataRow = dt.Select(String.Empty, String.Empty, DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Deleted)
            For Each dr As DataRow In arrRighe
                Using sc As New SqlCommand(String.Empty, cn)
                    Dim sWhere As String = String.Join(" AND ", (From c In arrChiave Select c.ColumnName & " = @k_" & c.ColumnName).ToArray)
                    Select Case dr.RowState
                        Case DataRowState.Added
                            sc.CommandText = String.Format("INSERT INTO {0} ({1}) VALUES ({2})", dt.TableName, _
                                String.Join(", ", (From c In arrColonne Select c.ColumnName).ToArray), _
                                String.Join(", ", (From c In arrColonne Select "@v_" & c.ColumnName).ToArray))
                        Case DataRowState.Modified
                            sc.CommandText = String.Format("UPDATE {0} SET {1} WHERE {2}", dt.TableName, _
                                String.Join(", ", (From c In arrColonne Select c.ColumnName & " = @v_" & c.ColumnName).ToArray), sWhere)
                        Case Else
                            sc.CommandText = String.Format("DELETE FROM {0} WHERE {1}", dt.TableName, sWhere)
                    End Select
                    If dr.RowState <> DataRowState.Deleted Then
                        For Each c As DataColumn In arrColonne
                            sc.Parameters.Add(priParametro("@v_" & c.ColumnName, dr(c), c.DataType))
                        Next
                    End If
                    If dr.RowState <> DataRowState.Added Then
                        For Each c As DataColumn In arrChiave
                            sc.Parameters.Add(priParametro("@k_" & c.ColumnName, dr(c, DataRowVersion.Original), c.DataType))
                        Next
                    End If
                    sc.ExecuteNonQuery()
                End Using
            Next
            For Each dr As DataRow In arrRighe
                dr.AcceptChanges()
            Next
            Return arrRighe.Length
        End Function

        ''' <summary>
        ''' La riga Statistiche di ogni riga cambiata della tabella (stesso GUID): creata con la riga,
        ''' aggiornata (data, utente, contatore) con la sua modifica, eliminata con essa: nel DataSet quando
        ''' la tabella Statistiche vi si trova (la salva Update), altrimenti direttamente nel database.
        ''' </summary>
        Private Sub priStatistiche(ByVal cn As SqlConnection, ByVal ds As DataSet, ByVal dt As DataTable)
            If Not dt.Columns.Contains("GUID") Then Exit Sub
            Dim dtStat As DataTable = If(ds.Tables.Contains(STATISTICHE), ds.Tables(STATISTICHE), Nothing)
            Dim dtOra As DateTime = DateTime.Now
            Dim sUtente As String = priUtenteCI()
            For Each dr As DataRow In dt.Select(String.Empty, String.Empty, DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Deleted)
                Dim gGUID As Object = If(dr.RowState = DataRowState.Deleted, dr("GUID", DataRowVersion.Original), dr("GUID"))
                Dim drStat As DataRow = Nothing
                If dtStat IsNot Nothing Then
                    For Each r As DataRow In dtStat.Rows
                        If gGUID.Equals(If(r.RowState = DataRowState.Deleted, r("GUID", DataRowVersion.Original), r("GUID"))) Then drStat = r : Exit For
                    Next
                End If
                ' chi salva puo' aver gia' aggiornato la Statistiche della riga
                If drStat IsNot Nothing AndAlso drStat.RowState <> DataRowState.Unchanged Then Continue For
                Select Case dr.RowState
                    Case DataRowState.Added
                        If dtStat IsNot Nothing Then
                            drStat = dtStat.NewRow
                            drStat("GUID") = gGUID
                            drStat("Tabella") = dt.TableName
                            drStat("dtCreazione") = dtOra
                            drStat("dtModifica") = dtOra
                            drStat("UtenteCreazioneCI") = sUtente
                            drStat("UtenteModificaCI") = sUtente
                            drStat("ContatoreModifiche") = 0
                            drStat("ContatoreImportazioni") = 0
                            drStat("ContatoreEsportazioni") = 0
                            dtStat.Rows.Add(drStat)
                        Else
                            priEsegui(cn, "INSERT INTO Statistiche (GUID, Tabella, dtCreazione, dtModifica, UtenteCreazioneCI, UtenteModificaCI, ContatoreModifiche, ContatoreImportazioni, ContatoreEsportazioni) " & _
                                "VALUES (@GUID, @tabella, @dt, @dt, @utente, @utente, 0, 0, 0)", gGUID, dt.TableName, dtOra, sUtente)
                        End If
                    Case DataRowState.Modified
                        If drStat IsNot Nothing Then
                            drStat("dtModifica") = dtOra
                            drStat("UtenteModificaCI") = sUtente
                            drStat("ContatoreModifiche") = If(IsDBNull(drStat("ContatoreModifiche")), 0, drStat("ContatoreModifiche")) + 1
                        Else
                            priEsegui(cn, "UPDATE Statistiche SET dtModifica = @dt, UtenteModificaCI = @utente, ContatoreModifiche = ContatoreModifiche + 1 WHERE GUID = @GUID", gGUID, dt.TableName, dtOra, sUtente)
                        End If
                    Case DataRowState.Deleted
                        If drStat IsNot Nothing Then
                            drStat.Delete()
                        Else
                            priEsegui(cn, "DELETE FROM Statistiche WHERE GUID = @GUID", gGUID, dt.TableName, dtOra, sUtente)
                        End If
                End Select
            Next
        End Sub

        Private Shared Sub priEsegui(ByVal cn As SqlConnection, ByVal sSQL As String, ByVal gGUID As Object, ByVal sTabella As String, ByVal dtOra As DateTime, ByVal sUtente As String)
            Using sc As New SqlCommand(sSQL, cn)
                sc.Parameters.Add(priParametro("@GUID", gGUID, GetType(Guid)))
                If sSQL.Contains("@tabella") Then sc.Parameters.Add(priParametro("@tabella", sTabella, GetType(String)))
                If sSQL.Contains("@dt") Then sc.Parameters.Add(priParametro("@dt", dtOra, GetType(DateTime)))
                If sSQL.Contains("@utente") Then sc.Parameters.Add(priParametro("@utente", sUtente, GetType(String)))
                sc.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Il codice dell'utente collegato, che firma le Statistiche.
        ''' </summary>
        Private Shared Function priUtenteCI() As String
            If Users.clUtente.CurrentUser Is Nothing Then Return String.Empty
            Return Users.clUtente.CurrentUser.Campi("CI")
        End Function

    End Class

End Namespace
