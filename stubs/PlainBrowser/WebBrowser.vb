' Stand-in for the browser engine behind System.Windows.Forms.WebBrowser, which Mono lacks here (its
' WebBrowser draws nothing and raises no Navigating): only the members the home pages and Form1 use.
' The page is parsed with HtmlAgilityPack and shown plainly in reading order, a line per block:
' headings and text as text, a table row per line, images by their alt text, links clickable (their
' href in StatusText on hover). No CSS and no scripts, but for the one the pages hold: a link's onclick
' that sets a window.external property sets it on ObjectForScripting (the search pager).
Imports System.Text
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports Jallavik.Framework.App

Namespace PlainBrowser

    Public Class WebBrowser
        Inherits Panel

        Public Event Navigating As WebBrowserNavigatingEventHandler
        Public Event DocumentTitleChanged As EventHandler
        Public Event StatusTextChanged As EventHandler

        ' the browser's options the forms set: a plain view has no drop, menu, shortcuts or script errors
        Public Property AllowWebBrowserDrop As Boolean
        Public Property IsWebBrowserContextMenuEnabled As Boolean
        Public Property WebBrowserShortcutsEnabled As Boolean
        Public Property AllowNavigation As Boolean = True
        Public Property ScriptErrorsSuppressed As Boolean
        ''' <summary>
        ''' The page's window.external.
        ''' </summary>
        Public Property ObjectForScripting As Object

        Private docPagina As HtmlAgilityPack.HtmlDocument = Nothing
        Private uUrl As Uri = Nothing
        Private boAbilita As Boolean = False
        ' the thread that made it: like a browser control, it is used from that thread only (Mono's
        ' Invoke on a form already closed runs the call on the caller's thread)
        Friend ReadOnly thrUI As Threading.Thread = Threading.Thread.CurrentThread
        Private sStato As String = String.Empty
        ' the line being written: its text, its links (start, length, anchor) and heading level
        Private sbRiga As New StringBuilder
        Private lisLink As New List(Of Tuple(Of Integer, Integer, HtmlNode))
        ' the link being written and where it starts on the line: a block inside it splits it on two lines
        Private nLink As HtmlNode = Nothing
        Private iInizioLink As Integer = 0
        Private iLivello As Integer = 0

        ' the page's lines
        Private pnlRighe As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True, .BackColor = SystemColors.Window, .Padding = New Padding(6)}

        Public Sub New()
            Controls.Add(pnlRighe)
        End Sub

        ''' <summary>
        ''' The page shown, Nothing before the first.
        ''' </summary>
        Public ReadOnly Property Document As HtmlElement
            Get
                Return If(docPagina Is Nothing, Nothing, New HtmlElement(Me, docPagina.DocumentNode))
            End Get
        End Property

        Public Property DocumentText As String
            Get
                Return If(docPagina Is Nothing, String.Empty, docPagina.DocumentNode.OuterHtml)
            End Get
            Set(ByVal value As String)
                uUrl = Nothing
                priCarica(value)
            End Set
        End Property

        Public ReadOnly Property DocumentTitle As String
            Get
                Dim n As HtmlNode = If(docPagina Is Nothing, Nothing, docPagina.DocumentNode.SelectSingleNode("//title"))
                Return If(n Is Nothing, String.Empty, HtmlEntity.DeEntitize(n.InnerText).Trim)
            End Get
        End Property

        Public ReadOnly Property StatusText As String
            Get
                Return sStato
            End Get
        End Property

        Public Sub Navigate(ByVal sUrl As String)
            Navigate(New Uri(sUrl))
        End Sub

        ''' <summary>
        ''' Raises Navigating; when not cancelled a local file is loaded, anything else (or a new
        ''' window) is handed to the system.
        ''' </summary>
        Public Sub Navigate(ByVal url As Uri, Optional ByVal newWindow As Boolean = False)
            Dim e As New WebBrowserNavigatingEventArgs(url, String.Empty)
            If Not newWindow Then RaiseEvent Navigating(Me, e)
            If e.Cancel Then Return
            If url.IsFile AndAlso Not newWindow Then
                uUrl = url
                priCarica(IO.File.ReadAllText(url.LocalPath))
            Else
                BaseApp.OpenURL(url.ToString)
            End If
        End Sub

        ''' <summary>
        ''' Loads the page's file again; called from another thread (a generator's), it is done on the
        ''' browser's own thread, as a browser control marshals its calls.
        ''' </summary>
        Public Overrides Sub Refresh()
            If Threading.Thread.CurrentThread IsNot thrUI Then
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Refresh))
                Return
            End If
            If uUrl IsNot Nothing AndAlso Not boAbilita Then priCarica(IO.File.ReadAllText(uUrl.LocalPath))
            MyBase.Refresh()
        End Sub

        ' Mono refreshes a control whose enabled state changes (as a modal window opens): only a repaint
        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            boAbilita = True
            MyBase.OnEnabledChanged(e)
            boAbilita = False
        End Sub

        Private Sub priCarica(ByVal sHTML As String)
            docPagina = New HtmlAgilityPack.HtmlDocument
            docPagina.LoadHtml(sHTML)
            Mostra()
            RaiseEvent DocumentTitleChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub Mostra()
            If docPagina Is Nothing Then Return
            pnlRighe.SuspendLayout()
            While pnlRighe.Controls.Count > 0
                pnlRighe.Controls(0).Dispose()
            End While
            priScrivi(docPagina.DocumentNode)
            priACapo()
            pnlRighe.ResumeLayout()
            priStato(String.Empty)
        End Sub

        Private Sub priScrivi(ByVal n As HtmlNode)
            Select Case n.Name
                Case "head", "script", "style", "#comment"
                    Return
                Case "#text"
                    priTesto(HtmlEntity.DeEntitize(n.InnerText))
                Case "img"
                    priTesto(n.GetAttributeValue("alt", String.Empty))
                Case "td", "th"
                    ' the cells apart, the empty ones left out
                    If sbRiga.Length > 0 AndAlso Not sbRiga.ToString.EndsWith("| ") Then priTesto(" | ")
            End Select
            Dim boBlocco As Boolean = Regex.IsMatch(n.Name, "^(p|div|h\d|ul|ol|li|table|tr|blockquote|hr|br|dl|dt|dd|pre)$")
            If boBlocco Then priACapo()
            If Regex.IsMatch(n.Name, "^h\d$") Then iLivello = CInt(n.Name.Substring(1))
            If n.Name = "li" Then priTesto("• ")
            If n.Name = "a" AndAlso n.Attributes.Contains("href") Then nLink = n : iInizioLink = sbRiga.Length
            For Each c As HtmlNode In n.ChildNodes
                priScrivi(c)
            Next
            If n Is nLink Then priLink() : nLink = Nothing
            If boBlocco Then priACapo()
        End Sub

        Private Sub priTesto(ByVal s As String)
            s = Regex.Replace(s, "\s+", " ")
            If sbRiga.Length = 0 OrElse sbRiga(sbRiga.Length - 1) = " "c Then s = s.TrimStart
            sbRiga.Append(s)
        End Sub

        ' the part of the line written since the link began is the link's
        Private Sub priLink()
            If nLink IsNot Nothing AndAlso sbRiga.Length > iInizioLink Then lisLink.Add(Tuple.Create(iInizioLink, sbRiga.Length - iInizioLink, nLink))
        End Sub

        ' the line written so far becomes a label with its links
        Private Sub priACapo()
            priLink()
            If sbRiga.ToString.Trim <> String.Empty Then
                Dim r As New priRiga(Me)
                r.AutoSize = True
                r.UseMnemonic = False
                r.MaximumSize = New Size(ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 10, 0)
                If iLivello > 0 Then r.Font = New Font(Font.FontFamily, Font.Size * (1.7F - iLivello / 10.0F), FontStyle.Bold)
                r.Text = Regex.Replace(sbRiga.ToString, "\| $", String.Empty)
                r.Links.Clear()
                For Each l As Tuple(Of Integer, Integer, HtmlNode) In lisLink
                    r.Links.Add(l.Item1, l.Item2, l.Item3)
                Next
                pnlRighe.Controls.Add(r)
            End If
            sbRiga.Length = 0
            lisLink.Clear()
            iInizioLink = 0
            iLivello = 0
        End Sub

        Protected Overrides Sub OnClientSizeChanged(ByVal e As EventArgs)
            MyBase.OnClientSizeChanged(e)
            For Each c As Control In pnlRighe.Controls
                c.MaximumSize = New Size(ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 10, 0)
            Next
        End Sub

        Private Sub priStato(ByVal s As String)
            If s = sStato Then Return
            sStato = s
            RaiseEvent StatusTextChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub priClic(ByVal a As HtmlNode)
            Dim sClick As String = a.GetAttributeValue("onclick", String.Empty)
            For Each m As Match In Regex.Matches(sClick, "window\.external\.(\w+)\s*=\s*([^;]+)")
                CallByName(ObjectForScripting, m.Groups(1).Value, CallType.Let, m.Groups(2).Value.Trim)
            Next
            If sClick.Contains("return false") Then Return
            Dim sHref As String = HtmlEntity.DeEntitize(a.GetAttributeValue("href", String.Empty))
            ' an anchor in the page: the pages have only the top one
            If sHref.StartsWith("#") Then
                pnlRighe.AutoScrollPosition = Point.Empty
            Else
                Navigate(New Uri(If(uUrl, New Uri("about:blank")), sHref))
            End If
        End Sub

        ' a line of the page; a click on a link follows it once the click is over
        Private Class priRiga
            Inherits LinkLabel

            Private wb As WebBrowser

            Public Sub New(ByVal w As WebBrowser)
                wb = w
            End Sub

            Protected Overrides Sub OnLinkClicked(ByVal e As LinkLabelLinkClickedEventArgs)
                MyBase.OnLinkClicked(e)
                wb.BeginInvoke(New Action(Of HtmlNode)(AddressOf wb.priClic), e.Link.LinkData)
            End Sub

            Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
                MyBase.OnMouseMove(e)
                Dim l As Link = PointInLink(e.X, e.Y)
                wb.priStato(If(l Is Nothing, String.Empty, HtmlEntity.DeEntitize(CType(l.LinkData, HtmlNode).GetAttributeValue("href", String.Empty))))
            End Sub

            ' a line takes no focus: Mono fails to focus a link not drawn yet
            Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
            End Sub

            Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
                MyBase.OnMouseLeave(e)
                wb.priStato(String.Empty)
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' An element of the page shown; setting its content shows the page again.
    ''' </summary>
    Public Class HtmlElement

        Private wb As WebBrowser
        Private nodo As HtmlNode

        Friend Sub New(ByVal w As WebBrowser, ByVal n As HtmlNode)
            wb = w
            nodo = n
        End Sub

        Public Property InnerHtml As String
            Get
                Return nodo.InnerHtml
            End Get
            Set(ByVal value As String)
                If Threading.Thread.CurrentThread IsNot wb.thrUI Then Throw New InvalidOperationException("Cross-thread operation not valid")
                nodo.InnerHtml = value
                wb.Mostra()
            End Set
        End Property

        Public ReadOnly Property All As HtmlElementCollection
            Get
                Return New HtmlElementCollection(wb, nodo)
            End Get
        End Property

        Public ReadOnly Property Body As HtmlElement
            Get
                Return New HtmlElement(wb, If(nodo.SelectSingleNode("//body"), nodo))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The elements inside an element, by id.
    ''' </summary>
    Public Class HtmlElementCollection

        Private wb As WebBrowser
        Private nodo As HtmlNode

        Friend Sub New(ByVal w As WebBrowser, ByVal n As HtmlNode)
            wb = w
            nodo = n
        End Sub

        Default Public ReadOnly Property Item(ByVal sId As String) As HtmlElement
            Get
                Dim n As HtmlNode = nodo.SelectSingleNode(".//*[@id='" & sId & "']")
                Return If(n Is Nothing, Nothing, New HtmlElement(wb, n))
            End Get
        End Property

    End Class

End Namespace
