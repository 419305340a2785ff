' Stand-in for the maker's framework (clRSSChannel, clRSSItem): reads the items of an RSS feed.
Imports System.Collections
Imports System.Xml

Namespace Jallavik.Framework.Data

    Public Class clRSSItem
        Public Property Title() As String = String.Empty
        Public Property Link() As String = String.Empty
        Public Property Description() As String = String.Empty
    End Class

    Public Class clRSSChannel

        Private sUrl As String

        Public Sub New(ByVal sFeedUrl As String)
            sUrl = sFeedUrl
        End Sub

        ''' <summary>
        ''' Scarica il feed (tramite il proxy delle impostazioni, se c'è) e ne rende le voci (clRSSItem).
        ''' </summary>
        Public Function GetChannelItems() As ArrayList
            Dim doc As New XmlDocument
            Dim al As New ArrayList
            Dim p As Net.WebProxy = App.BaseApp.Current.MyProxy.GetProxy
            If p.Address IsNot Nothing Then doc.XmlResolver = New XmlUrlResolver With {.Proxy = p}
            doc.Load(sUrl)
            For Each n As XmlNode In doc.SelectNodes("/rss/channel/item")
                Dim it As New clRSSItem
                If n("title") IsNot Nothing Then it.Title = n("title").InnerText
                If n("link") IsNot Nothing Then it.Link = n("link").InnerText
                If n("description") IsNot Nothing Then it.Description = n("description").InnerText
                al.Add(it)
            Next
            Return al
        End Function

    End Class

End Namespace
