' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library.DataObjectCommandImpExp):
' the export/import command. Export gathers, for each chosen element (KeyValue), the rows of its
' ChildTables tied to it and writes dsExternal with the ExportConfig entries as DataSet XML (gzip when
' isCompress); import reads the file back (LoadFile, CheckVersion) and each Execute merges one element
' table into the database, asking the user through RequestUserFeedBack when a row already exists.
Imports System.IO
Imports System.IO.Compression
Imports System.Data.SqlClient
Imports Jallavik.Framework.App

Namespace Jallavik.DataObjects.Library

    Public Class DataObjectCommandImpExp
        Inherits DataObjectCommand
        Implements ICommandExporter, IDisposable

        '-- tabella del file con le configurazioni (Dato, Valore)
        Private Const TAB_CONFIG As String = "ImpExpConfig"
        '-- tabelle importate da un proprio passo (le altre vanno con la macchina)
        Private Shared ReadOnly arrPassi() As String = {"fraBLOB", "norPericolo", "norCartello", "Norma", "Requisito", "relRTFAllegato", "MacchinaProgettoView", "Statistiche"}

        Public Event ExceptionThrown As ExceptionThrownEventHandler(Of ExceptionThrownEventArgs)
        Public Event RequestUserFeedBack As EventHandler(Of RequestUserFeedBackEventArgs)

        Public Property FileName() As String
        Public Property dsExternal() As DataSet
        Public Property isCompress() As Boolean
        Public Property isLoaded() As Boolean
        Public Property IsSimulation() As Boolean

        Private dicExport As New Dictionary(Of String, String)
        Private dicImport As New Dictionary(Of String, String)
        Private dsFile As DataSet
        Private iFatti As Integer
        Private eRisposta As enUserFeedback
        Private bSempre As Boolean
        Private dicCopie As New Dictionary(Of Guid, Guid)
        '-- le righe che questo import ha già scritto o deciso dal caricamento del file: un passo successivo non le richiede
        Private hsFatte As New HashSet(Of String)

        Public Sub New(ByVal sName As String)
            MyBase.New(sName)
        End Sub

        Public Sub New(ByVal sName As String, ByVal oKeyValue As Object, ByVal ParamArray arrChildTables() As String)
            MyBase.New(sName, oKeyValue, arrChildTables)
        End Sub

        Private Property ICommandExporter_OperationState() As enImpExpOperationState Implements ICommandExporter.OperationState
            Get
                Return OperationState
            End Get
            Set(ByVal value As enImpExpOperationState)
                OperationState = value
            End Set
        End Property

        Public Property ExportConfig(ByVal sKey As String) As String
            Get
                Return If(dicExport.ContainsKey(sKey), dicExport(sKey), String.Empty)
            End Get
            Set(ByVal value As String)
                dicExport(sKey) = value
            End Set
        End Property

        ''' <summary>
        ''' Configurazioni lette dal file; "*" rende l'elenco delle chiavi separate da virgola.
        ''' </summary>
        Public Property ImportConfig(ByVal sKey As String) As String
            Get
                If sKey = "*" Then Return String.Join(",", dicImport.Keys)
                Return If(dicImport.ContainsKey(sKey), dicImport(sKey), String.Empty)
            End Get
            Set(ByVal value As String)
                dicImport(sKey) = value
            End Set
        End Property

        Protected Friend Overrides Function OnExecute(ByVal ds As DataSet) As Boolean
            Try
                If isLoaded Then priImporta() Else priEsporta(ds)
            Catch ex As Exception
                RaiseEvent ExceptionThrown(Me, New ExceptionThrownEventArgs(ex))
            End Try
            Return True
        End Function

#Region "Export"
        Private Sub priEsporta(ByVal ds As DataSet)
            If dsExternal Is Nothing Then dsExternal = ds
            If Canceled Then Return
            OperationState = enImpExpOperationState.Saving
            Dim lisTabelle As List(Of String) = ChildTables.Where(Function(t) dsExternal.Tables.Contains(t) AndAlso t <> "Statistiche").ToList()
            Dim dsDB As New DataSet
            Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Export")
                For Each sTab As String In lisTabelle.Concat({"Statistiche"})
                    Using da As New SqlDataAdapter("SELECT * FROM " & sTab, cn)
                        da.Fill(dsDB, sTab)
                    End Using
                Next
            End Using
            Dim lisRighe As List(Of DataRow) = priRelazionate(dsDB, lisTabelle, If(ChildTables.Count > 0, ChildTables(0), ""), KeyValue)
            Dim hsGUID As New HashSet(Of Object)(lisRighe.Where(Function(r) r.Table.Columns.Contains("GUID")).Select(Function(r) r("GUID")))
            lisRighe.AddRange(dsDB.Tables("Statistiche").Rows.Cast(Of DataRow).Where(Function(r) hsGUID.Contains(r("GUID"))))
            dsExternal.EnforceConstraints = False
            For Each r As DataRow In lisRighe
                Dim tab As DataTable = dsExternal.Tables(r.Table.TableName)
                If tab.PrimaryKey.Length = 1 AndAlso tab.Rows.Find(r(tab.PrimaryKey(0).ColumnName)) IsNot Nothing Then Continue For
                Dim nuova As DataRow = tab.NewRow()
                For Each c As DataColumn In tab.Columns
                    If r.Table.Columns.Contains(c.ColumnName) Then nuova(c) = r(c.ColumnName)
                Next
                tab.Rows.Add(nuova)
            Next
            iFatti += 1
            Progress.SetProgress(iFatti * 100 / Math.Max(1, Progress.ItemCount))
            If iFatti >= Progress.ItemCount AndAlso Not Canceled Then
                OperationState = enImpExpOperationState.SavingFile
                SaveFile(dsExternal)
                OperationState = enImpExpOperationState.Finished
            End If
        End Sub

        ''' <summary>
        ''' Scrive il file di scambio: il DataSet con il suo schema e le configurazioni di export.
        ''' </summary>
        Protected Overridable Sub SaveFile(ByVal ds As DataSet)
            Dim dsOut As DataSet = ds.Copy()
            Dim tabConfig As DataTable = dsOut.Tables.Add(TAB_CONFIG)
            tabConfig.Columns.Add("Dato", GetType(String))
            tabConfig.Columns.Add("Valore", GetType(String))
            For Each sKey As String In dicExport.Keys
                tabConfig.Rows.Add(sKey, dicExport(sKey))
            Next
            Using fs As Stream = File.Create(FileName)
                Using s As Stream = If(isCompress, New GZipStream(fs, CompressionMode.Compress), fs)
                    dsOut.WriteXml(s, XmlWriteMode.WriteSchema)
                End Using
            End Using
        End Sub
#End Region

#Region "Import"
        ''' <summary>
        ''' Legge il file (decompresso se isCompress): False quando non è un file leggibile.
        ''' </summary>
        Public Function LoadFile() As Boolean
            OperationState = enImpExpOperationState.LoadingFile
            dsFile = New DataSet
            dicImport.Clear()
            dicCopie.Clear()
            hsFatte.Clear()
            bSempre = False
            Try
                Using fs As Stream = File.OpenRead(FileName)
                    Using s As Stream = If(isCompress, New GZipStream(fs, CompressionMode.Decompress), fs)
                        dsFile.ReadXml(s, XmlReadMode.ReadSchema)
                    End Using
                End Using
            Catch ex As Exception
                dsFile = Nothing
                Return False
            End Try
            If dsFile.Tables.Contains(TAB_CONFIG) Then
                For Each r As DataRow In dsFile.Tables(TAB_CONFIG).Rows
                    If Not r.IsNull("Dato") Then dicImport(r("Dato").ToString) = If(r.IsNull("Valore"), String.Empty, r("Valore").ToString)
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' True quando il file caricato è di questo DataSet (nome, namespace, tabelle e colonne);
        ''' allora ne porta le righe in dsExternal.
        ''' </summary>
        Public Function CheckVersion(ByVal ds As DataSet) As Boolean
            OperationState = enImpExpOperationState.ValidatingFile
            If dsFile Is Nothing OrElse dsFile.DataSetName <> ds.DataSetName OrElse dsFile.Namespace <> ds.Namespace Then Return False
            For Each t As DataTable In dsFile.Tables
                If t.TableName = TAB_CONFIG Then Continue For
                If Not ds.Tables.Contains(t.TableName) Then Return False
                For Each c As DataColumn In t.Columns
                    If Not ds.Tables(t.TableName).Columns.Contains(c.ColumnName) Then Return False
                Next
            Next
            dsExternal.EnforceConstraints = False
            For Each t As DataTable In dsFile.Tables
                If t.TableName <> TAB_CONFIG AndAlso dsExternal.Tables.Contains(t.TableName) Then dsExternal.Tables(t.TableName).Merge(t, False, MissingSchemaAction.Ignore)
            Next
            Dim sTab As String = If(ChildTables.Count > 0, ChildTables(0), "MacchinaProgettoView")
            Progress.ItemCount = If(dsExternal.Tables.Contains(sTab), dsExternal.Tables(sTab).Rows.Count, 0)
            isLoaded = True
            Return True
        End Function

        ''' <summary>
        ''' Un passo dell'import: ChildTables(0) è l'elemento; KeyValue l'elemento scelto o Nothing (tutti).
        ''' </summary>
        Private Sub priImporta()
            If Canceled Then Return
            Dim sRadice As String = ChildTables(0)
            OperationState = enImpExpOperationState.Working
            Dim lisTabelle As New List(Of String)
            For Each t As DataTable In dsExternal.Tables
                If t.Rows.Count = 0 Then Continue For
                If t.TableName = sRadice OrElse (sRadice = "Norma" AndAlso t.TableName = "Requisito") OrElse
                   (sRadice = "Macchina" AndAlso Not arrPassi.Contains(t.TableName)) Then lisTabelle.Add(t.TableName)
            Next
            Dim lisRighe As List(Of DataRow) = priRelazionate(dsExternal, lisTabelle, sRadice, KeyValue)
            Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Import")
                cn.Open()
                For i As Integer = 0 To lisRighe.Count - 1
                    If Canceled Then Exit For
                    priImportaRiga(cn, lisRighe(i))
                    Progress.SetProgress((i + 1) * 100 / lisRighe.Count)
                Next
            End Using
            If Not Canceled Then OperationState = enImpExpOperationState.Completed
        End Sub

        Private Sub priImportaRiga(ByVal cn As SqlConnection, ByVal r As DataRow)
            Dim sTab As String = r.Table.TableName
            Dim bGUID As Boolean = r.Table.Columns.Contains("GUID") AndAlso Not r.IsNull("GUID")
            Dim bCopia As Boolean = False
            Dim dicValori As New Dictionary(Of String, Object)
            For Each c As DataColumn In r.Table.Columns
                Dim v As Object = r(c)
                If TypeOf v Is Guid AndAlso dicCopie.ContainsKey(CType(v, Guid)) Then
                    v = dicCopie(CType(v, Guid))
                    bCopia = True
                End If
                dicValori(c.ColumnName) = v
            Next
            Dim arrChiavi() As String = If(bGUID, {"GUID"}, r.Table.Columns.Cast(Of DataColumn).Where(Function(c) c.DataType Is GetType(Guid)).Select(Function(c) c.ColumnName).ToArray())
            Dim tabDB As DataTable = priLeggi(cn, sTab, arrChiavi, dicValori)
            Dim bAggiorna As Boolean = False
            If tabDB.Rows.Count > 0 Then
                If Not bGUID OrElse Not hsFatte.Add(sTab & dicValori("GUID").ToString) Then Return
                Dim eScelta As enUserFeedback = If(bCopia, enUserFeedback.eUserCreateCopy, priChiedi(r, tabDB.Rows(0)))
                Select Case eScelta
                    Case enUserFeedback.eUserSkip
                        Return
                    Case enUserFeedback.eUserOverwriteNew
                        If Not priData(r.Table.DataSet, r("GUID"), "dtModifica") > priDataDB(cn, r("GUID")) Then Return
                        bAggiorna = True
                    Case enUserFeedback.eUserOverwrite
                        bAggiorna = True
                    Case enUserFeedback.eUserCreateCopy
                        Dim gNuovo As Guid = Guid.NewGuid()
                        dicCopie(CType(r("GUID"), Guid)) = gNuovo
                        dicValori("GUID") = gNuovo
                End Select
            End If
            If IsSimulation Then Return
            priScrivi(cn, sTab, tabDB, arrChiavi, dicValori, bAggiorna)
            If bGUID Then hsFatte.Add(sTab & dicValori("GUID").ToString)
            '-- la riga di Statistiche dell'elemento
            If bGUID AndAlso sTab <> "Statistiche" AndAlso r.Table.DataSet.Tables.Contains("Statistiche") Then
                For Each rs As DataRow In r.Table.DataSet.Tables("Statistiche").Select("GUID = '" & r("GUID").ToString & "'")
                    Dim dicStat As New Dictionary(Of String, Object)
                    For Each c As DataColumn In rs.Table.Columns
                        dicStat(c.ColumnName) = rs(c)
                    Next
                    dicStat("GUID") = dicValori("GUID")
                    Dim tabStat As DataTable = priLeggi(cn, "Statistiche", {"GUID"}, dicStat)
                    priScrivi(cn, "Statistiche", tabStat, {"GUID"}, dicStat, tabStat.Rows.Count > 0)
                Next
            End If
        End Sub

        Private Function priChiedi(ByVal r As DataRow, ByVal rDB As DataRow) As enUserFeedback
            If bSempre Then Return eRisposta
            Dim dicExt As New Dictionary(Of String, String), dicDB As New Dictionary(Of String, String)
            dicExt("Table") = r.Table.TableName
            If r.Table.Columns.Contains("CI") Then dicExt("CI") = r("CI").ToString
            If rDB.Table.Columns.Contains("CI") Then dicDB("CI") = rDB("CI").ToString
            For Each s As String In {"dtCreazione", "dtModifica"}
                Dim dExt As Date = priData(r.Table.DataSet, r("GUID"), s)
                If dExt > Date.MinValue Then dicExt(s) = dExt.ToString
            Next
            Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Import")
                Dim tabStat As DataTable = priLeggi(cn, "Statistiche", {"GUID"}, New Dictionary(Of String, Object) From {{"GUID", rDB("GUID")}})
                If tabStat.Rows.Count > 0 Then
                    For Each s As String In {"dtCreazione", "dtModifica"}
                        If tabStat.Columns.Contains(s) AndAlso Not tabStat.Rows(0).IsNull(s) Then dicDB(s) = tabStat.Rows(0)(s).ToString
                    Next
                End If
            End Using
            Dim e As New RequestUserFeedBackEventArgs(dicExt, dicDB, enUserFeedback.eUserSkip)
            RaiseEvent RequestUserFeedBack(Me, e)
            If Canceled Then Return enUserFeedback.eUserSkip
            eRisposta = e.UserFeedBack
            bSempre = e.SkipFeedBack
            Return eRisposta
        End Function

        Private Function priData(ByVal ds As DataSet, ByVal gGUID As Object, ByVal sColonna As String) As Date
            If Not ds.Tables.Contains("Statistiche") OrElse Not ds.Tables("Statistiche").Columns.Contains(sColonna) Then Return Date.MinValue
            Dim arr() As DataRow = ds.Tables("Statistiche").Select("GUID = '" & gGUID.ToString & "'")
            Return If(arr.Length = 0 OrElse arr(0).IsNull(sColonna), Date.MinValue, CDate(arr(0)(sColonna)))
        End Function

        Private Function priDataDB(ByVal cn As SqlConnection, ByVal gGUID As Object) As Date
            Dim tab As DataTable = priLeggi(cn, "Statistiche", {"GUID"}, New Dictionary(Of String, Object) From {{"GUID", gGUID}})
            Return If(tab.Rows.Count = 0 OrElse Not tab.Columns.Contains("dtModifica") OrElse tab.Rows(0).IsNull("dtModifica"), Date.MinValue, CDate(tab.Rows(0)("dtModifica")))
        End Function

        Private Function priLeggi(ByVal cn As SqlConnection, ByVal sTab As String, ByVal arrChiavi() As String, ByVal dicValori As Dictionary(Of String, Object)) As DataTable
            Dim cmd As New SqlCommand("SELECT * FROM " & sTab & " WHERE " & String.Join(" AND ", arrChiavi.Select(Function(k) k & " = @" & k)), cn)
            For Each k As String In arrChiavi
                cmd.Parameters.AddWithValue("@" & k, dicValori(k))
            Next
            Dim tab As New DataTable(sTab)
            Using da As New SqlDataAdapter(cmd)
                da.Fill(tab)
            End Using
            Return tab
        End Function

        Private Sub priScrivi(ByVal cn As SqlConnection, ByVal sTab As String, ByVal tabDB As DataTable, ByVal arrChiavi() As String, ByVal dicValori As Dictionary(Of String, Object), ByVal bAggiorna As Boolean)
            Dim lisColonne As List(Of String) = dicValori.Keys.Where(Function(k) tabDB.Columns.Contains(k)).ToList()
            Dim sSQL As String
            If bAggiorna Then
                sSQL = "UPDATE " & sTab & " SET " & String.Join(", ", lisColonne.Select(Function(k) k & " = @" & k)) &
                       " WHERE " & String.Join(" AND ", arrChiavi.Select(Function(k) k & " = @" & k))
            Else
                sSQL = "INSERT INTO " & sTab & " (" & String.Join(", ", lisColonne) & ") VALUES (" & String.Join(", ", lisColonne.Select(Function(k) "@" & k)) & ")"
            End If
            Using cmd As New SqlCommand(sSQL, cn)
                For Each k As String In lisColonne
                    cmd.Parameters.AddWithValue("@" & k, If(dicValori(k), DBNull.Value))
                Next
                If cn.State <> ConnectionState.Open Then cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Sub
#End Region

        ''' <summary>
        ''' Le righe di lisTabelle legate all'elemento: la riga con GUID = oChiave (o, se Nothing, tutte
        ''' quelle di sRadice), le righe che vi rimandano (a cascata) e poi le righe a cui queste
        ''' rimandano, padri prima dei figli. I documenti del fascicolo hanno lo stesso GUID del loro nodo.
        ''' </summary>
        Private Shared Function priRelazionate(ByVal ds As DataSet, ByVal lisTabelle As List(Of String), ByVal sRadice As String, ByVal oChiave As Object) As List(Of DataRow)
            Dim lisRighe As New List(Of DataRow), hsRighe As New HashSet(Of DataRow), hsGUID As New HashSet(Of Guid)
            Dim arrTutte = lisTabelle.Where(Function(t) ds.Tables.Contains(t)).SelectMany(Function(t) ds.Tables(t).Rows.Cast(Of DataRow)).ToList()
            Dim fAggiungi = Sub(r As DataRow)
                                If hsRighe.Add(r) Then
                                    lisRighe.Add(r)
                                    If r.Table.Columns.Contains("GUID") AndAlso Not r.IsNull("GUID") Then hsGUID.Add(CType(r("GUID"), Guid))
                                End If
                            End Sub
            For Each r As DataRow In arrTutte
                If If(oChiave Is Nothing, r.Table.TableName = sRadice, r.Table.Columns.Contains("GUID") AndAlso r("GUID").Equals(oChiave)) Then fAggiungi(r)
            Next
            Dim bNuove As Boolean = True
            Do While bNuove
                bNuove = False
                For Each r As DataRow In arrTutte
                    If Not hsRighe.Contains(r) AndAlso (priRiferimenti(r).Any(Function(g) hsGUID.Contains(g)) OrElse
                       (r.Table.Columns.Contains("GUID") AndAlso Not r.IsNull("GUID") AndAlso hsGUID.Contains(CType(r("GUID"), Guid)))) Then
                        fAggiungi(r)
                        bNuove = True
                    End If
                Next
            Loop
            Dim lisPadri As New List(Of DataRow)
            Do
                Dim hsRif As New HashSet(Of Guid)(lisRighe.Concat(lisPadri).SelectMany(AddressOf priRiferimenti))
                Dim arrNuovi = arrTutte.Where(Function(r) Not hsRighe.Contains(r) AndAlso r.Table.Columns.Contains("GUID") AndAlso Not r.IsNull("GUID") AndAlso hsRif.Contains(CType(r("GUID"), Guid))).ToList()
                If arrNuovi.Count = 0 Then Exit Do
                For Each r As DataRow In arrNuovi
                    hsRighe.Add(r)
                Next
                lisPadri.InsertRange(0, arrNuovi)
            Loop
            Return lisPadri.Concat(lisRighe).ToList()
        End Function

        Private Shared Function priRiferimenti(ByVal r As DataRow) As IEnumerable(Of Guid)
            Return r.Table.Columns.Cast(Of DataColumn).Where(Function(c) c.ColumnName <> "GUID" AndAlso c.DataType Is GetType(Guid) AndAlso Not r.IsNull(c)).Select(Function(c) CType(r(c), Guid))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If dsFile IsNot Nothing Then dsFile.Dispose()
            dsFile = Nothing
            dsExternal = Nothing
        End Sub

    End Class

End Namespace
