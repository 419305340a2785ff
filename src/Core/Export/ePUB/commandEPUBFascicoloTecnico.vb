Imports System.Xml.Linq

Namespace Core.Export.ePUB

    ''' <summary>
    ''' E-book del fascicolo tecnico: per ogni macchina una pagina, poi una pagina per nodo del
    ''' fascicolo (in ordine NodoSX, livello dal nested set).
    ''' </summary>
    Public Class commandEPUBFascicoloTecnico
        Inherits abscommandEPUB

        Public Sub New(ByVal sName As String)
            MyBase.New(sName)
        End Sub

        Protected Overrides Function GetPagine(ByVal ds As DataSet) As List(Of KeyValuePair(Of String, XElement()))
            Dim lis As New List(Of KeyValuePair(Of String, XElement()))
            ' Each machine gets a level-1 page, followed directly by its own Fascicolo Tecnico
            ' nodes.
            For Each rMac As DataRow In ds.Tables("Macchina").Rows
                lis.Add(New KeyValuePair(Of String, XElement())(GetTitolo(rMac), GetCorpo(rMac, 1).ToArray))
                ' Sorting by NodoSX puts every node after its ancestors, which the depth
                ' computation below relies on.
                Dim arrNodi() As DataRow = ds.Tables("FascicoloTecnico").Select("GUIDP_Macchina = '" & rMac("GUID").ToString & "'", "NodoSX")
                ' Holds the NodoDX of the still-open ancestors of the current node, so its count
                ' is the node's depth.
                Dim stkDX As New Stack(Of Integer)
                For Each rNodo As DataRow In arrNodi
                    Dim iSX As Integer = If(rNodo.IsNull("NodoSX"), 0, CInt(rNodo("NodoSX")))
                    ' Ancestors whose right bound is below this left bound are closed. For
                    ' example, (1,10), (2,5), (3,4) give levels 2, 3 and 4, and then (6,9) pops 4
                    ' and 5 and gets level 3.
                    Do While stkDX.Count > 0 AndAlso stkDX.Peek < iSX
                        stkDX.Pop()
                    Loop
                    lis.Add(New KeyValuePair(Of String, XElement())(GetTitolo(rNodo), GetCorpo(rNodo, stkDX.Count + 2).ToArray))
                    ' A node without NodoDX is never pushed, so it counts as an ancestor of
                    ' nothing.
                    If Not rNodo.IsNull("NodoDX") Then stkDX.Push(CInt(rNodo("NodoDX")))
                Next
            Next
            Return lis
        End Function

    End Class

End Namespace
