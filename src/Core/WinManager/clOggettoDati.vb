Imports Jallavik.Framework.App
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Datasets

Namespace Core.WinManager

    ''' <summary>
    ''' Le righe della tabella di un oggetto, lette e salvate con le loro Statistiche attraverso i data object:
    ''' il lavoro comune alle finestre PRO, MAN e DOC.
    ''' </summary>
    Friend Class clOggettoDati

        Public ReadOnly Oggetto As String
        Public ReadOnly Tabella As String
        Public ReadOnly ds As New cemfuDataSet
        Private oDati As IDataObject(Of DataSet)

        Public Sub New(ByVal sOggetto As String)
            Oggetto = sOggetto
            Tabella = WinMan.Tabella(sOggetto)
            ' Le righe nuove precedono la loro Statistiche: i vincoli si verificano nel database.
            ds.EnforceConstraints = False
            oDati = New DataObjectFactory("cemfu", Application.StartupPath).Create(Tabella)
            ' Una tabella che il DataSet tipizzato non ha riceve le sue colonne da una lettura senza righe
            If Not ds.Tables.Contains(Tabella) Then Carica("GUID", Guid.Empty)
        End Sub

        Public ReadOnly Property Righe() As DataTable
            Get
                Return ds.Tables(Tabella)
            End Get
        End Property

        ''' <summary>
        ''' Carica le righe con sColonna = gChiave (tutte se sColonna è vuota) e le loro Statistiche.
        ''' </summary>
        Public Sub Carica(ByVal sColonna As String, ByVal gChiave As Guid)
            ds.Clear()
            If String.IsNullOrEmpty(sColonna) Then
                oDati.Fill(ds, New DataObjectCommand("Get" & Tabella, Nothing, Tabella, "Statistiche"))
            Else
                oDati.Fill(ds, New DataObjectCommand("Get" & Tabella & "By" & sColonna, gChiave, Tabella, "Statistiche"))
            End If
        End Sub

        ''' <summary>
        ''' La colonna della chiave del padre: la prima GUIDP_ della tabella, o Nothing.
        ''' </summary>
        Public Function ColonnaPadre() As String
            For Each c As DataColumn In Righe.Columns
                If c.ColumnName.StartsWith("GUIDP") Then Return c.ColumnName
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Una riga nuova, staccata, con un GUID nuovo.
        ''' </summary>
        Public Function NuovaRiga() As DataRow
            Dim dr As DataRow = Righe.NewRow
            dr("GUID") = Guid.NewGuid
            Return dr
        End Function

        ''' <summary>
        ''' Salva le modifiche della tabella; il data object tiene le righe Statistiche. Rende False, con l'evento generato, se il
        ''' salvataggio non riesce.
        ''' </summary>
        Public Function Salva() As Boolean
            Try
                oDati.Update(ds, New DataObjectCommand("Update" & Tabella, Nothing, "Statistiche", Tabella))
                ds.AcceptChanges()
                Return True
            Catch ex As Exception
                BaseApp.Current.EventMan.Generate(ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
