Imports Jallavik.Framework.App
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Datasets

Namespace Core.WinManager

    ''' <summary>
    ''' Le righe della tabella di un oggetto, lette e salvate con la sua Statistiche attraverso i data object:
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
        ''' Una riga nuova con un GUID nuovo e la sua riga Statistiche.
        ''' </summary>
        Public Function NuovaRiga() As DataRow
            Dim dr As DataRow = Righe.NewRow
            dr("GUID") = Guid.NewGuid
            Return dr
        End Function

        ''' <summary>
        ''' Prima del salvataggio: le righe aggiunte ricevono la loro riga Statistiche, quelle modificate
        ''' ne aggiornano data, utente e contatore; le Statistiche delle righe eliminate sono eliminate.
        ''' </summary>
        Private Sub priStatistiche()
            Dim sUtente As String = String.Empty
            If Framework.Users.clUtente.CurrentUser IsNot Nothing Then sUtente = Framework.Users.clUtente.CurrentUser.Campi("CI")
            For Each dr As DataRow In Righe.Rows
                Dim gRiga As Guid
                If dr.RowState = DataRowState.Deleted Then
                    gRiga = CType(dr("GUID", DataRowVersion.Original), Guid)
                Else
                    gRiga = CType(dr("GUID"), Guid)
                End If
                Dim drStat As cemfuDataSet.StatisticheRow = ds.Statistiche.FindByGUID(gRiga)
                Select Case dr.RowState
                    Case DataRowState.Added
                        If drStat Is Nothing Then
                            drStat = ds.Statistiche.NewStatisticheRow
                            drStat.GUID = gRiga
                            drStat.Tabella = Tabella
                            drStat.dtCreazione = Now
                            drStat.UtenteCreazioneCI = sUtente
                            drStat.ContatoreModifiche = 0
                            drStat.dtModifica = Now
                            drStat.UtenteModificaCI = sUtente
                            ds.Statistiche.AddStatisticheRow(drStat)
                        End If
                    Case DataRowState.Modified
                        If drStat IsNot Nothing Then
                            drStat.dtModifica = Now
                            drStat.UtenteModificaCI = sUtente
                            drStat.ContatoreModifiche = If(drStat.IsContatoreModificheNull, 0, drStat.ContatoreModifiche) + 1
                        End If
                    Case DataRowState.Deleted
                        If drStat IsNot Nothing Then drStat.Delete()
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Salva le modifiche della tabella e delle Statistiche. Rende False, con l'evento generato, se il
        ''' salvataggio non riesce.
        ''' </summary>
        Public Function Salva() As Boolean
            Try
                priStatistiche()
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
