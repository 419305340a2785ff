Imports Aga.Controls.Tree
Imports Jallavik.Macchine.Core.UI.Tree

''' <summary>
''' The archive model under a TreeViewAdv, fed by readers over in-memory rows in place of SQL.
''' </summary>
Public Class TreeModelTests

    Private ReadOnly gAz As Guid = Guid.NewGuid, gPr As Guid = Guid.NewGuid, gLinea As Guid = Guid.NewGuid
    Private ReadOnly gComp As Guid = Guid.NewGuid, gS10 As Guid = Guid.NewGuid, gAS As Guid = Guid.NewGuid
    Private aziende As New List(Of Object())

    Private Function Reader(ByVal cols As String, ByVal rows As IEnumerable(Of Object())) As IDataReader
        Dim tb As New DataTable
        For Each c As String In cols.Split(","c)
            tb.Columns.Add(c)
        Next
        For Each r As Object() In rows
            tb.Rows.Add(r)
        Next
        Return tb.CreateDataReader
    End Function

    Private Sub Carica(ByVal sender As Object, ByVal e As BaseTreeModelDataLoadingEventArgs)
        Dim mac As String = "GUID,CI,flLinea,GUIDP_Progetto,Matricola"
        Dim ft As String = "GUID,Tipo,CI,NodoSX,NodoDX,Titolo,depth"
        If e.Node Is Nothing Then
            e.DataReader = Reader("GUID,RagioneSociale,TotaleProgetti,TotaleProgettiPermessi", aziende)
        ElseIf e.Node.GroupName = "Azienda" Then
            e.DataReader = Reader("GUID,GUIDP_Azienda,CI", {New Object() {gPr, gAz, "P1"}})
        ElseIf e.Node.GroupName = "Progetto" Then
            e.DataReader = Reader(mac, {New Object() {gLinea, "Linea", True, gPr, ""}})
        ElseIf e.Node.GroupName = "ListaComponenti" Then
            Assert.Equal(gLinea, e.Node.Parent.GUID)
            e.DataReader = Reader(mac, {New Object() {gComp, "Comp", False, gPr, ""}})
        ElseIf e.Node.GroupName = "Macchina" Then
            e.DataReader = Reader(ft, {New Object() {gS10, "S10", "S10", 1, 4, "Valutazioni", 0}})
        ElseIf TypeOf e.Node Is NodeOrderedFT Then
            Dim n As NodeOrderedFT = CType(e.Node, NodeOrderedFT)
            Assert.Equal(gLinea, n.GUIDRoot)
            Assert.Equal(2, n.Depth + 2)
            e.DataReader = Reader(ft, {New Object() {gAS, "AS2", "AS", 2, 3, "", 1}})
        Else
            e.Cancel = True
        End If
    End Sub

    Private Function Figlio(ByVal n As TreeNodeAdv, ByVal i As Integer) As TreeNodeAdv
        Return n.Children(i)
    End Function

    <Fact>
    Public Sub LineExpandsToComponentListThenTechnicalFile()
        aziende.Add(New Object() {gAz, "Alfa", 1, -1})
        Dim model As New BaseTreeModel
        AddHandler model.DataLoading, AddressOf Carica
        Dim tv As New TreeViewAdv With {.LoadOnDemand = True}
        tv.Model = model

        Dim az As TreeNodeAdv = Figlio(tv.Root, 0)
        az.Expand()
        Dim pr As TreeNodeAdv = Figlio(az, 0)
        pr.Expand()
        Dim linea As TreeNodeAdv = Figlio(pr, 0)
        linea.Expand()
        Assert.Equal({"ListaComponenti", "S10"}, linea.Children.Select(Function(c) CType(c.Tag, BaseNode).GroupName).ToArray)

        Dim lst As NodeComponenti = CType(Figlio(linea, 0).Tag, NodeComponenti)
        Assert.Equal(gLinea, lst.GUID)
        Assert.Same(pr.Tag, lst.Progetto)
        Figlio(linea, 0).Expand()
        Assert.Equal("Comp", CType(Figlio(Figlio(linea, 0), 0).Tag, BaseNode).Text)

        Dim s10 As TreeNodeAdv = Figlio(linea, 1)
        Dim ordered As BaseOrderedTreeModel = CType(CType(s10.Tag, BaseNode).Model, BaseOrderedTreeModel)
        Assert.Same(linea.Tag, ordered.Root)
        s10.Expand()
        Assert.Equal("AS2", CType(Figlio(s10, 0).Tag, BaseNode).GroupName)
        Assert.True(Figlio(s10, 0).IsLeaf)
    End Sub

    <Fact>
    Public Sub RereadingALevelShowsRowsAddedAndDropsRowsGone()
        aziende.Add(New Object() {gAz, "Beta", 0, 0})
        Dim model As New BaseTreeModel
        AddHandler model.DataLoading, AddressOf Carica
        Dim tv As New TreeViewAdv
        tv.Model = model
        tv.SelectedNode = Figlio(tv.Root, 0)
        Assert.Equal(BaseNode.UserAllowedOperationEnum.ReadOnly, CType(tv.SelectedNode.Tag, BaseNode).UserAllowedOperation)

        Dim gNuova As Guid = Guid.NewGuid
        aziende.Clear()
        aziende.Add(New Object() {gNuova, "Alfa", 2, -1})
        model.GetChildren(TreePath.Empty)

        Assert.Equal({"Alfa"}, tv.Root.Children.Select(Function(c) CType(c.Tag, BaseNode).Text).ToArray)
        Assert.Null(tv.SelectedNode)
        Assert.Equal("2", CType(Figlio(tv.Root, 0).Tag, BaseNode).MoreData)
    End Sub

End Class
