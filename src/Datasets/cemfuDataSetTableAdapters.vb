Imports System.Data.SqlClient
Imports Jallavik.Framework.App

' Gli adattatori delle tabelle di cemfuDataSet, con i soli metodi che il programma chiama.
' Leggono con SqlClient sulla connessione di BaseApp.Current.ConnectionMan; i valori vanno come parametri.
Namespace Datasets.cemfuDataSetTableAdapters

    Public MustInherit Class absTableAdapter
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' Svuota la tabella e la riempie con il risultato della query; rende il numero di righe lette.
        ''' </summary>
        Protected Function proFill(ByVal dt As DataTable, ByVal sSQL As String, ByVal ParamArray par() As SqlParameter) As Integer
            Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection(Me.GetType.Name)
                Using cmd As New SqlCommand(sSQL, cn)
                    cmd.Parameters.AddRange(par)
                    Using da As New SqlDataAdapter(cmd)
                        dt.Clear()
                        Return da.Fill(dt)
                    End Using
                End Using
            End Using
        End Function

        Protected Shared Function proGUID(ByVal gGUID As Guid) As SqlParameter
            Dim p As New SqlParameter("@GUID", SqlDbType.UniqueIdentifier)
            p.Value = gGUID
            Return p
        End Function

    End Class

    Public Class fraEventLogTableAdapter
        Inherits absTableAdapter

        ''' <summary>
        ''' Gli ultimi 1000 eventi, dal piu' recente.
        ''' </summary>
        Public Function FillBy1000(ByVal dataTable As cemfuDataSet.fraEventLogDataTable) As Integer
            Return proFill(dataTable, "SELECT TOP 1000 GUID, dtEvento, ID, Livello, DS, UtenteCI FROM fraEventLog ORDER BY dtEvento DESC")
        End Function

    End Class

    Public Class AziendaTableAdapter
        Inherits absTableAdapter

        Public Function Fill(ByVal dataTable As cemfuDataSet.AziendaDataTable) As Integer
            Return proFill(dataTable, "SELECT * FROM Azienda")
        End Function

    End Class

    Public Class FascicoloTecnicoTableAdapter
        Inherits absTableAdapter

        ''' <summary>
        ''' I nodi del fascicolo tecnico che non appartengono ad alcuna macchina.
        ''' </summary>
        Public Function FillByMacchinaGUIDNull(ByVal dataTable As cemfuDataSet.FascicoloTecnicoDataTable) As Integer
            Return proFill(dataTable, "SELECT * FROM FascicoloTecnico WHERE GUIDP_Macchina IS NULL")
        End Function

    End Class

    Public Class FTRelazioniViewTableAdapter
        Inherits absTableAdapter

        Private Const SELECT_FT As String = "SELECT GUID, NodoSX, NodoDX, GUIDMacchina, GUIDLinea, GUIDProgetto, GUIDAzienda FROM FTRelazioniView WHERE "

        Public Function FillByProgettoGUID(ByVal dataTable As cemfuDataSet.FTRelazioniViewDataTable, ByVal gGUID As Guid) As Integer
            Return proFill(dataTable, SELECT_FT & "GUIDProgetto = @GUID ORDER BY GUIDMacchina, NodoSX", proGUID(gGUID))
        End Function

        ''' <summary>
        ''' Le righe del fascicolo tecnico della macchina, con linea, progetto e azienda; una macchina ancora
        ''' senza fascicolo rende una riga con la parte del fascicolo vuota.
        ''' </summary>
        Public Function FillByMacchinaGUID(ByVal dataTable As cemfuDataSet.FTRelazioniViewDataTable, ByVal gGUID As Guid) As Integer
            Return proFill(dataTable, "SELECT FascicoloTecnico.GUID, NodoSX, NodoDX, Macchina.GUID AS GUIDMacchina, Macchina.GUIDP_Macchina AS GUIDLinea, Progetto.GUID AS GUIDProgetto, Progetto.GUIDP_Azienda AS GUIDAzienda " & _
                "FROM Macchina LEFT JOIN FascicoloTecnico ON FascicoloTecnico.GUIDP_Macchina = Macchina.GUID LEFT JOIN Progetto ON Macchina.GUIDP_Progetto = Progetto.GUID WHERE Macchina.GUID = @GUID ORDER BY NodoSX", proGUID(gGUID))
        End Function

        Public Function FillByDocGUID(ByVal dataTable As cemfuDataSet.FTRelazioniViewDataTable, ByVal gGUID As Guid) As Integer
            Return proFill(dataTable, SELECT_FT & "GUID = @GUID", proGUID(gGUID))
        End Function

    End Class

End Namespace
