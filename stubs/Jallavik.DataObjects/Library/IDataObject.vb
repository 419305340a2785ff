' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library.IDataObject): a data object
' fills, saves and runs the commands of its definition on a DataSet.
Namespace Jallavik.DataObjects.Library

    Public Interface IDataObject(Of In T As DataSet)

        ''' <summary>
        ''' Riempie le tabelle del comando (ChildTables) con il suo SQL, sulla chiave KeyValue.
        ''' </summary>
        Sub Fill(ByVal ds As T, ByVal cmd As DataObjectCommand)

        ''' <summary>
        ''' Salva sul database le righe cambiate delle tabelle del comando.
        ''' </summary>
        Sub Update(ByVal ds As T, ByVal cmd As DataObjectCommand)

        ''' <summary>
        ''' Esegue il comando: quelli che fanno un lavoro proprio (export, import) lo fanno, gli altri riempiono.
        ''' </summary>
        Sub Execute(ByVal ds As T, ByVal cmd As DataObjectCommand)

    End Interface

End Namespace
