' Stand-in for DOL.DHtml.DHtmlParser (the HTML parser the home-page generators use): the parser,
' the document and the collections. The parsing is handed on to HtmlAgilityPack; the tree is kept
' here, changed by the generators and written back as HTML.
Imports System.IO
Imports System.Text
Imports DOL.DHtml.DHtmlParser.Node

Namespace DOL.DHtml.DHtmlParser

    Public Class DHtmlGeneralParser

        ''' <summary>
        ''' Legge un testo HTML e ne rende i nodi di primo livello.
        ''' </summary>
        Public Function Parse(ByVal sHTML As String) As DHtmlNodeCollection
            Dim d As New HtmlAgilityPack.HtmlDocument
            Dim col As New DHtmlNodeCollection(Nothing)
            d.LoadHtml(If(sHTML, String.Empty))
            For Each h As HtmlAgilityPack.HtmlNode In d.DocumentNode.ChildNodes
                Dim n As DHtmlNode = priConverti(h)
                If n IsNot Nothing Then col.Add(n)
            Next
            Return col
        End Function

        Private Shared Function priConverti(ByVal h As HtmlAgilityPack.HtmlNode) As DHtmlNode
            Select Case h.NodeType
                Case HtmlAgilityPack.HtmlNodeType.Element
                    Dim e As New DHtmlElement(h.Name)
                    For Each a As HtmlAgilityPack.HtmlAttribute In h.Attributes
                        e.Attributes.Add(New DHtmlAttribute(a.Name, a.DeEntitizeValue))
                    Next
                    For Each c As HtmlAgilityPack.HtmlNode In h.ChildNodes
                        Dim n As DHtmlNode = priConverti(c)
                        If n IsNot Nothing Then e.Nodes.Add(n)
                    Next
                    Return e
                Case HtmlAgilityPack.HtmlNodeType.Text
                    Dim s As String = CType(h, HtmlAgilityPack.HtmlTextNode).Text
                    ' il testo di script e style resta com'e'
                    If h.ParentNode IsNot Nothing AndAlso (h.ParentNode.Name = "script" Or h.ParentNode.Name = "style") Then
                        Return New DHtmlText(s, True)
                    End If
                    Return New DHtmlText(HtmlAgilityPack.HtmlEntity.DeEntitize(s), False)
                Case HtmlAgilityPack.HtmlNodeType.Comment
                    ' commenti e DOCTYPE
                    Return New DHtmlText(h.OuterHtml, True)
            End Select
            Return Nothing
        End Function

    End Class

    Public Class DHtmlDocument

        Private parHTML As DHtmlGeneralParser
        Private colNodi As New DHtmlNodeCollection(Nothing)

        Public Sub New()
            Me.New(New DHtmlGeneralParser)
        End Sub

        Public Sub New(ByVal parser As DHtmlGeneralParser)
            parHTML = parser
        End Sub

        Public ReadOnly Property Nodes() As DHtmlNodeCollection
            Get
                Return colNodi
            End Get
        End Property

        Public Sub Load(ByVal sPath As String)
            LoadHtml(File.ReadAllText(sPath, Encoding.UTF8))
        End Sub

        Public Sub LoadHtml(ByVal sHTML As String)
            colNodi.Clear()
            For Each n As DHtmlNode In parHTML.Parse(sHTML)
                colNodi.Add(n)
            Next
        End Sub

        ''' <summary>
        ''' Scrive l'intero documento come HTML.
        ''' </summary>
        Public Sub Save(ByVal sPath As String)
            Dim sb As New StringBuilder(4096)
            For Each n As DHtmlNode In colNodi
                sb.Append(n.HTML)
            Next
            File.WriteAllText(sPath, sb.ToString, New UTF8Encoding(False))
        End Sub

    End Class

    Public Class DHtmlNodeCollection
        Inherits System.Collections.ObjectModel.Collection(Of DHtmlNode)

        Private eOwner As DHtmlElement

        Friend Sub New(ByVal owner As DHtmlElement)
            eOwner = owner
        End Sub

        ''' <summary>
        ''' Il nodo alla posizione indicata; Nothing fuori dai limiti.
        ''' </summary>
        Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As DHtmlNode
            Get
                If index < 0 Or index >= Count Then Return Nothing
                Return MyBase.Item(index)
            End Get
        End Property

        ''' <summary>
        ''' Gli elementi di questo livello con il nome di tag indicato.
        ''' </summary>
        Public Function FindByName(ByVal sName As String) As DHtmlNodeCollection
            Dim col As New DHtmlNodeCollection(Nothing)
            For Each n As DHtmlNode In Me
                If TypeOf n Is DHtmlElement AndAlso String.Equals(CType(n, DHtmlElement).Name, sName, StringComparison.OrdinalIgnoreCase) Then
                    col.Items.Add(n)
                End If
            Next
            Return col
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DHtmlNode)
            ' un nodo aggiunto passa sotto l'elemento di questa raccolta
            If eOwner IsNot Nothing Then item.Parent = eOwner
            MyBase.InsertItem(index, item)
        End Sub

    End Class

    Public Class DHtmlAttribute

        Public Property Name() As String = String.Empty
        Public Property Value() As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal sName As String, ByVal sValue As String)
            Name = sName
            Value = sValue
        End Sub

    End Class

    Public Class DHtmlAttributeCollection
        Inherits System.Collections.ObjectModel.Collection(Of DHtmlAttribute)

        Default Public Overloads ReadOnly Property Item(ByVal sName As String) As DHtmlAttribute
            Get
                For Each a As DHtmlAttribute In Me
                    If String.Equals(a.Name, sName, StringComparison.OrdinalIgnoreCase) Then Return a
                Next
                Return Nothing
            End Get
        End Property

        Public Function HasAttribute(ByVal sName As String) As Boolean
            Return Item(sName) IsNot Nothing
        End Function

    End Class

End Namespace
