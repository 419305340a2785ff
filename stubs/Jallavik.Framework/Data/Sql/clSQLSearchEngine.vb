' Stand-in for the maker's framework (Jallavik.Framework.Data.Sql.clSQLSearchEngine): searches the text
' in the text columns of the tables named in the locale table SearchTables, through SqlClient.
Imports System.Data.SqlClient
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.Data.Sql

    Public Class clSQLSearchEngine
        Inherits absSearchEngine

        Public Property ConnectionString() As String = String.Empty

        Public Overrides Sub Search()
            SetRunning(True)
            Try
                Dim dtTabelle As DataTable = Nothing
                If BaseApp.Current.LocaleDataSet.Tables.Contains("SearchTables") Then dtTabelle = BaseApp.Current.LocaleDataSet.Tables("SearchTables")
                Using cn As New SqlConnection(ConnectionString)
                    cn.Open()
                    If dtTabelle IsNot Nothing Then
                        For Each rT As DataRow In dtTabelle.Rows
                            Dim sTab As String = rT("Tabella").ToString
                            If CriteriaTables.Count = 0 OrElse CriteriaTables.Contains(sTab) Then
                                OnChangeStatus(String.Format(BaseApp.GetString("Ricerca in {0}..."), rT("TabellaDS")))
                                priCercaTabella(cn, sTab, rT("TabellaDS").ToString)
                            End If
                        Next
                    End If
                End Using
                OnChangeStatus(String.Format(BaseApp.GetString("Ricerca terminata: {0} risultati"), ResultsTable.Rows.Count))
            Finally
                SetRunning(False)
            End Try
        End Sub

        Private Sub priCercaTabella(ByVal cn As SqlConnection, ByVal sTab As String, ByVal sTabDS As String)
            Dim lisTesto As New List(Of String)
            Dim sParent As String = Nothing
            ' le colonne della tabella
            Using cmd As New SqlCommand(String.Format("SELECT * FROM [{0}] WHERE 1 = 0", sTab), cn), rd As SqlDataReader = cmd.ExecuteReader
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim sCol As String = rd.GetName(i)
                    If rd.GetFieldType(i) Is GetType(String) Then lisTesto.Add(sCol)
                    If sParent Is Nothing AndAlso rd.GetFieldType(i) Is GetType(Guid) AndAlso sCol.StartsWith("GUIDP", StringComparison.OrdinalIgnoreCase) Then sParent = sCol
                Next
            End Using
            If lisTesto.Count = 0 Then Return
            Dim sWhere As String = String.Join(" OR ", lisTesto.Select(Function(c) String.Format("[{0}] LIKE @testo", c)))
            Using cmd As New SqlCommand(String.Format("SELECT * FROM [{0}] WHERE {1}", sTab, sWhere), cn)
                cmd.Parameters.AddWithValue("@testo", "%" & SearchedText & "%")
                Using rd As SqlDataReader = cmd.ExecuteReader
                    While rd.Read
                        AppendResult(priGuid(rd, "GUID"), priGuid(rd, sParent), sTab, sTabDS, priTesto(rd, "CI"), priTesto(rd, "DS"))
                    End While
                End Using
            End Using
        End Sub

        Private Shared Function priGuid(ByVal rd As SqlDataReader, ByVal sCol As String) As Guid
            If sCol Is Nothing Then Return Guid.Empty
            Dim o As Object = rd(sCol)
            If TypeOf o Is Guid Then Return CType(o, Guid)
            Return Guid.Empty
        End Function

        Private Shared Function priTesto(ByVal rd As SqlDataReader, ByVal sCol As String) As String
            For i As Integer = 0 To rd.FieldCount - 1
                If String.Equals(rd.GetName(i), sCol, StringComparison.OrdinalIgnoreCase) Then Return If(rd.IsDBNull(i), String.Empty, rd.GetValue(i).ToString)
            Next
            Return String.Empty
        End Function

    End Class

End Namespace
