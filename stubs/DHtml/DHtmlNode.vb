' Stand-in for DOL.DHtml.DHtmlParser.Node (the nodes of the DOL.DHtml parser): elements and texts,
' each able to write itself back as HTML.
Imports System.Text

Namespace DOL.DHtml.DHtmlParser.Node

    Public MustInherit Class DHtmlNode

        Public Property Parent() As DHtmlElement

        Public MustOverride ReadOnly Property NodeName() As String

        ''' <summary>
        ''' Il nodo scritto come HTML (per un elemento: tag, attributi e contenuto).
        ''' </summary>
        Public ReadOnly Property HTML() As String
            Get
                Dim sb As New StringBuilder(256)
                WriteTo(sb)
                Return sb.ToString
            End Get
        End Property

        Friend MustOverride Sub WriteTo(ByVal sb As StringBuilder)

    End Class

    Public Class DHtmlElement
        Inherits DHtmlNode

        Private Shared ReadOnly sVuoti As String() = {"area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "track", "wbr"}

        Private colNodi As DHtmlNodeCollection
        Private colAttributi As New DHtmlAttributeCollection

        Public Sub New(ByVal sName As String)
            Name = sName.ToLowerInvariant
            colNodi = New DHtmlNodeCollection(Me)
        End Sub

        Public Property Name() As String

        Public Overrides ReadOnly Property NodeName() As String
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property Nodes() As DHtmlNodeCollection
            Get
                Return colNodi
            End Get
        End Property

        Public ReadOnly Property Attributes() As DHtmlAttributeCollection
            Get
                Return colAttributi
            End Get
        End Property

        Friend Overrides Sub WriteTo(ByVal sb As StringBuilder)
            sb.Append("<").Append(Name)
            For Each a As DHtmlAttribute In colAttributi
                sb.Append(" ").Append(a.Name).Append("=""").Append(System.Net.WebUtility.HtmlEncode(If(a.Value, String.Empty))).Append("""")
            Next
            sb.Append(">")
            If Array.IndexOf(sVuoti, Name) >= 0 Then Return
            For Each n As DHtmlNode In colNodi
                n.WriteTo(sb)
            Next
            sb.Append("</").Append(Name).Append(">")
        End Sub

    End Class

    Public Class DHtmlText
        Inherits DHtmlNode

        ' testo da scrivere com'e' (commenti, script, style)
        Private boRaw As Boolean

        Public Sub New()
        End Sub

        Friend Sub New(ByVal sText As String, ByVal boTestoGrezzo As Boolean)
            Text = sText
            boRaw = boTestoGrezzo
        End Sub

        Public Property Text() As String = String.Empty

        Public Overrides ReadOnly Property NodeName() As String
            Get
                Return "#text"
            End Get
        End Property

        Friend Overrides Sub WriteTo(ByVal sb As StringBuilder)
            If boRaw Then
                sb.Append(Text)
            Else
                sb.Append(System.Net.WebUtility.HtmlEncode(If(Text, String.Empty)))
            End If
        End Sub

    End Class

End Namespace
