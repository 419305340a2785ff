Imports Aga.Controls.Tree

Namespace Core.UI.Tree

    ''' <summary>
    ''' Nodo dell'albero archivio: GroupName dice che cosa rappresenta (Azienda, Progetto,
    ''' Macchina, ListaComponenti o il Tipo di un nodo del Fascicolo Tecnico).
    ''' </summary>
    Public Class BaseNode

        Public Enum UserAllowedOperationEnum
            NULL = 0
            [ReadOnly] = 1
            WriteClose = 2
        End Enum

        Public Property GUID() As Guid
        ''' <summary>GUID della macchina proprietaria del Fascicolo Tecnico (nodi FT).</summary>
        Public Property GUIDRoot() As Guid
        Public Property GroupName() As String = String.Empty
        Public Property Text() As String = String.Empty
        Public Property MoreData() As String = String.Empty
        ''' <summary>Chiave dell'icona nella libreria 16 px.</summary>
        Public Property IconState() As Object
        Public Property Parent() As BaseNode
        Public Property Model() As ITreeModel
        Public Property UserAllowedOperation() As UserAllowedOperationEnum = UserAllowedOperationEnum.WriteClose
        Public Property IsLeaf() As Boolean

        ' figli letti dal modello (Nothing finche' non caricati), linea di produzione, modello FT
        Friend Nodes As List(Of BaseNode)
        Friend Linea As Boolean
        Friend FTModel As BaseOrderedTreeModel

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' Nodo del Fascicolo Tecnico: insieme annidato (NodoSX, NodoDX) della macchina GUIDRoot.
    ''' </summary>
    Public Class NodeOrderedFT
        Inherits BaseNode

        Public Property Depth() As Integer
        Public Property NodoSX() As Integer
        Public Property NodoDX() As Integer
    End Class

    ''' <summary>
    ''' Elenco dei componenti di una linea: ha il GUID della linea (Parent) e il suo progetto.
    ''' </summary>
    Public Class NodeComponenti
        Inherits BaseNode

        Public Property Progetto() As BaseNode
    End Class

    ''' <summary>
    ''' Icona di stato presa da ImageList con la chiave (o l'indice) data da DataPropertyName.
    ''' </summary>
    Public Class NodeStateIconAdv
        Inherits Aga.Controls.Tree.NodeControls.NodeStateIcon

        Public Property ImageList() As ImageList

        Protected Overrides Function GetIcon(ByVal node As TreeNodeAdv) As Image
            Dim v As Object = GetValue(node)
            If TypeOf v Is Image Then Return CType(v, Image)
            If v Is Nothing OrElse ImageList Is Nothing Then Return Nothing
            If TypeOf v Is Integer Then
                If CInt(v) >= 0 AndAlso CInt(v) < ImageList.Images.Count Then Return ImageList.Images(CInt(v))
            ElseIf ImageList.Images.ContainsKey(v.ToString) Then
                Return ImageList.Images(v.ToString)
            End If
            Return Nothing
        End Function
    End Class

End Namespace
