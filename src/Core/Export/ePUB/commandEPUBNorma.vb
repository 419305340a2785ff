Imports System.Xml.Linq

Namespace Core.Export.ePUB

    ''' <summary>
    ''' E-book di una norma o check list: una pagina per norma.
    ''' </summary>
    Public Class commandEPUBNorma
        Inherits abscommandEPUB

        Public Sub New(ByVal sName As String, ByVal oKeyValue As Object, ByVal ParamArray arrChildTables() As String)
            MyBase.New(sName, oKeyValue, arrChildTables)
        End Sub

        Protected Overrides Function GetPagine(ByVal ds As DataSet) As List(Of KeyValuePair(Of String, XElement()))
            ' One level-1 page per Norma row, in the table's row order. Rows of the other tables
            ' in the data set do not become pages.
            Return ds.Tables("Norma").Rows.Cast(Of DataRow).Select(Function(r) New KeyValuePair(Of String, XElement())(GetTitolo(r), GetCorpo(r, 1).ToArray)).ToList()
        End Function

    End Class

End Namespace
