Imports Jallavik.DataObjects.Library
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine.Datasets

Public Class DataObjectTests

    Private Shared Function Carica(ByVal o As IDataObject(Of DataSet), ByVal gUtente As Guid) As cemfuDataSet
        Dim ds As New cemfuDataSet
        o.Fill(ds, New DataObjectCommand("FillConfigurazione", gUtente, "UtenteConfigurazione", "Statistiche"))
        Return ds
    End Function

    ''' <summary>
    ''' Update keeps each saved row's Statistiche row: created with the row (table, user, counters),
    ''' updated with its change (counter, creation date kept), deleted with it.
    ''' </summary>
    <Fact>
    Public Sub UpdateKeepsTheStatisticheRowOfEachSavedRow()
        TestApp.Start()
        Dim gUtente As Guid = clUtente.CurrentUser.UserGUID
        Dim o As IDataObject(Of DataSet) = New DataObjectFactory("cemfu", Application.StartupPath).Create("UtenteConfigurazione")
        Dim cmdUpdate As New DataObjectCommand("UpdateConfigurazione", gUtente, "UtenteConfigurazione", "Statistiche")
        Dim g As Guid = Guid.NewGuid

        Dim ds As cemfuDataSet = Carica(o, gUtente)
        ds.UtenteConfigurazione.AddUtenteConfigurazioneRow(g, gUtente, 0, "Test.Statistiche", "1")
        o.Update(ds, cmdUpdate)

        ds = Carica(o, gUtente)
        Dim s As cemfuDataSet.StatisticheRow = ds.Statistiche.FindByGUID(g)
        Assert.Equal("UtenteConfigurazione", s.Tabella)
        Assert.Equal("admin", s.UtenteCreazioneCI)
        Assert.Equal(0, s.ContatoreModifiche)
        Dim dtCreazione As Date = s.dtCreazione

        ds.UtenteConfigurazione.FindByGUID(g).Valore = "2"
        o.Update(ds, cmdUpdate)
        ds = Carica(o, gUtente)
        Assert.Equal("2", ds.UtenteConfigurazione.FindByGUID(g).Valore)
        Assert.Equal(1, ds.Statistiche.FindByGUID(g).ContatoreModifiche)
        Assert.Equal(dtCreazione, ds.Statistiche.FindByGUID(g).dtCreazione)

        ds.UtenteConfigurazione.FindByGUID(g).Delete()
        o.Update(ds, cmdUpdate)
        ds = Carica(o, gUtente)
        Assert.Null(ds.UtenteConfigurazione.FindByGUID(g))
        Assert.Null(ds.Statistiche.FindByGUID(g))
    End Sub

End Class

Public Class EventLogAdapterTests

    ''' <summary>
    ''' FillBy1000 gives the events EventMan wrote, newest first.
    ''' </summary>
    <Fact>
    Public Sub FillBy1000ReturnsTheEventsNewestFirst()
        TestApp.Start()
        Jallavik.Framework.App.BaseApp.Current.EventMan.Generate(141)
        System.Threading.Thread.Sleep(20)
        Jallavik.Framework.App.BaseApp.Current.EventMan.Generate(140, "x")
        Dim ds As New cemfuDataSet
        Using adapter As New cemfuDataSetTableAdapters.fraEventLogTableAdapter
            adapter.FillBy1000(ds.fraEventLog)
        End Using
        Assert.Equal(140, ds.fraEventLog(0).ID)
        Assert.Equal(141, ds.fraEventLog(1).ID)
        Assert.True(ds.fraEventLog(0).dtEvento >= ds.fraEventLog(1).dtEvento)
    End Sub

End Class
