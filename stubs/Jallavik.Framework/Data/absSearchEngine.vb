' Stand-in for the maker's framework (Jallavik.Framework.Data.absSearchEngine): the search engine's
' base, with its results table, its running state and the events a search raises.
Namespace Jallavik.Framework.Data

    Public MustInherit Class absSearchEngine

        ''' <summary>
        ''' Una risposta trovata: la riga e' gia' in ResultsTable.
        ''' </summary>
        Public Event eAppendResult(ByVal rowResult As DataRow)
        Public Event eChangeStatus(ByVal sStatus As String)
        Public Event eRunningChanged()

        Public Property SearchedText() As String = String.Empty

        Private lisTabelle As New List(Of String)
        ''' <summary>
        ''' Le tabelle in cui cercare; vuota vuol dire tutte.
        ''' </summary>
        Public ReadOnly Property CriteriaTables() As List(Of String)
            Get
                Return lisTabelle
            End Get
        End Property

        Private dtRisultati As DataTable = priNuovaTabella()
        Public ReadOnly Property ResultsTable() As DataTable
            Get
                Return dtRisultati
            End Get
        End Property

        Private boRunning As Boolean = False
        Public ReadOnly Property Running() As Boolean
            Get
                Return boRunning
            End Get
        End Property

        ''' <summary>
        ''' Esegue la ricerca di SearchedText, sincrona, sollevando gli eventi.
        ''' </summary>
        Public MustOverride Sub Search()

        Protected Sub SetRunning(ByVal value As Boolean)
            If value Then dtRisultati = priNuovaTabella()
            boRunning = value
            RaiseEvent eRunningChanged()
        End Sub

        Protected Sub OnChangeStatus(ByVal sStatus As String)
            RaiseEvent eChangeStatus(sStatus)
        End Sub

        Protected Sub AppendResult(ByVal gChiave As Guid, ByVal gChiaveParent As Guid, ByVal sTabella As String, ByVal sTabellaDS As String, ByVal sCI As String, ByVal sDS As String)
            Dim r As DataRow = dtRisultati.Rows.Add(gChiave, gChiaveParent, sTabella, sTabellaDS, sCI, sDS)
            RaiseEvent eAppendResult(r)
        End Sub

        Private Shared Function priNuovaTabella() As DataTable
            Dim dt As New DataTable("Risultati")
            dt.Columns.Add("Chiave", GetType(Guid))
            dt.Columns.Add("ChiaveParent", GetType(Guid))
            dt.Columns.Add("Tabella", GetType(String))
            dt.Columns.Add("TabellaDS", GetType(String))
            dt.Columns.Add("CI", GetType(String))
            dt.Columns.Add("DS", GetType(String))
            Return dt
        End Function

    End Class

End Namespace
