' Shows a home page in a WebBrowser control, built by a generator picked by the browser engine's
' major version. On load, a generator whose Init succeeds gets the browser locked down, is exposed
' to page script and supplies the temp file to load; otherwise its DocumentText is shown. Link
' clicks are handed to the generator, and its events open forms, reveal a tree node, reload the
' page or replace parts of the loaded document.
Imports Jallavik.Framework
Imports System.Text
Imports Jallavik.Macchine.Core.WinManager
Imports Jallavik.Framework.App
Public Class frmHome
    Private WithEvents htmGen As absHomeGenerator
    Private Sub frmHome_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Engines at major version 5 or lower get the classic generator; all others get the
        ' standard one.
        If BaseApp.Current.EventMan.IEVersion.Major <= 5 Then
            htmGen = New clHomeGeneratorClassic
        Else
            htmGen = New clHomeGenerator
        End If
        If htmGen.Init Then
            webHome.AllowWebBrowserDrop = False
            webHome.IsWebBrowserContextMenuEnabled = False
            webHome.WebBrowserShortcutsEnabled = False
            webHome.AllowNavigation = True
            ' Page script can reach the generator's public members through window.external.
            webHome.ObjectForScripting = htmGen
            webHome.ScriptErrorsSuppressed = True
            ' The temp file is a file URL, so the Navigating handler lets it load in place.
            webHome.Navigate(htmGen.TempFile)
        Else
            webHome.DocumentText = htmGen.DocumentText
        End If
    End Sub
    Private Sub tbrHomeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbrHomeSettings.Click, mnuStrumentiHomeSettings.Click
        Using f As New App.frmProxySettings
            f.ShowDialog(Me)
        End Using
    End Sub
    Private Sub webHome_DocumentTitleChanged(sender As Object, e As EventArgs) Handles webHome.DocumentTitleChanged
        ' With an empty title, the caption is only the localized "Home" string.
        If webHome.DocumentTitle <> String.Empty Then Me.Text = BaseApp.GetString("Home") & " - " & webHome.DocumentTitle Else Me.Text = BaseApp.GetString("Home")
        Me.TabText = Me.Text
    End Sub
    Private Sub webHome_Navigating(sender As Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles webHome.Navigating
        ' Only local file URLs, such as the generated temp page, and the blank page that DocumentText
        ' loads first load in place. Any other link is cancelled and passed to htmGen; if htmGen does
        ' not handle it, it opens in a new browser window.
        If Not e.Url.IsFile AndAlso e.Url.ToString <> "about:blank" Then
            e.Cancel = True
            If htmGen.Navigate(e.Url) = False Then webHome.Navigate(e.Url, True)
        End If
    End Sub
    Private Sub webHome_StatusTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles webHome.StatusTextChanged
        BaseApp.Current.EventMan.Indicate("panInfo", webHome.StatusText)
    End Sub
    Private Sub htmGen_eOpenForm(sender As Object, e As OpenFormEventArgs) Handles htmGen.eOpenForm
        WinMan.Current.Open(e)
    End Sub
    Private Sub htmGen_eOpenHome(sGUID As String) Handles htmGen.eOpenHome
        ' sGUID must be in a format that Guid accepts, or the constructor throws.
        WinMan.Current.EnsureVisibleInTree("Macchina", New Guid(sGUID), True, True)
    End Sub
    Private Sub htmGen_eRefresh(ByVal iPageNumber As Integer) Handles htmGen.eRefresh
        webHome.Refresh()
    End Sub
    Private Delegate Sub RefreshNodeDelegate(ByVal sNodeName As String)
    Private delRefreshNode As New RefreshNodeDelegate(AddressOf RefreshNode)
    Private Sub htmGen_eRefreshNode(sNodeName As String) Handles htmGen.eRefreshNode
        ' Invoke runs RefreshNode on the form's UI thread and waits for it, because the document
        ' can only be changed there.
        If delRefreshNode IsNot Nothing Then Me.Invoke(delRefreshNode, New Object() {sNodeName})
    End Sub
    Public Sub RefreshNode(ByVal sNodeName As String)
        Try
            ' "store" reads the generator key "content.store"; "pages" writes the same HTML into
            ' "pages" and "pagesbottom"; any other name is its own key. If the element is absent,
            ' the exception is swallowed and the page stays unchanged.
            If sNodeName = "store" Then
                webHome.Document.All(sNodeName).InnerHtml = htmGen("content." & sNodeName)
            ElseIf sNodeName = "pages" Then
                webHome.Document.All(sNodeName).InnerHtml = htmGen(sNodeName)
                webHome.Document.All(sNodeName & "bottom").InnerHtml = htmGen(sNodeName)
            Else
                webHome.Document.All(sNodeName).InnerHtml = htmGen(sNodeName)
            End If
        Catch ex As Exception
            'nothing here
        End Try
    End Sub
End Class
