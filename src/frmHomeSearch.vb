' Shows the results of a SQL text search inside a docked web browser page. On load the form picks
' an HTML generator by browser version, binds it to a search engine created in the constructor,
' loads the generated page and starts the engine on a low-priority background thread. When timer
' refresh is on, a timer redraws the status, results and page links while the thread lives.
' Otherwise the generator's node refresh events are marshalled onto the UI thread. Page scripts
' reach the generator through the browser's scripting object, and its events open forms, reveal
' tree items and stop or restart the search.
Imports System.Threading
Imports System.ComponentModel


Imports Jallavik.Framework.App
Imports Jallavik.Framework.Data
Imports Jallavik.Framework.Data.Sql
Imports Jallavik.Framework.UI.Docking

Imports Jallavik.Macchine.Core


Public Class frmHomeSearch
    Inherits DockContent

#Region "DECLARATIONS"
    ''' <summary>
    ''' Lets RefreshNode be called through Invoke, so a node refresh raised off the UI thread
    ''' touches the browser only on the thread that owns it.
    ''' </summary>
    Private Delegate Sub RefreshNodeDelegate(ByVal sNodeName As String)
    Private WithEvents htmGen As absHomeGenerator
    Private WithEvents cEngine As clSQLSearchEngine
    Private thrBackgroundSearch As Thread = Nothing
    Private sPageTitle As String = String.Empty
    Private delRefreshNode As RefreshNodeDelegate
#End Region

#Region "PROPERTIES"
    ''' <summary>
    ''' Reads and writes the engine directly, so callers can set the search text after construction
    ''' and before Load starts the search.
    ''' </summary>
    Public Property SearchedText() As String
        Get
            Return cEngine.SearchedText
        End Get
        Set( _
        ByVal value As String)
            cEngine.SearchedText = value
        End Set
    End Property

    Public Overridable ReadOnly Property CriteriaTables() As List(Of String)
        Get
            Return cEngine.CriteriaTables
        End Get
    End Property

    Public Property PageTitle() As String
        Get
            ' The browser's document title is cached on first non-empty read; while it is empty
            ' the lookup is repeated on every read.
            If sPageTitle = String.Empty Then sPageTitle = webHome.DocumentTitle
            Return sPageTitle
        End Get
        Protected Set( _
        ByVal value As String)
            sPageTitle = value
        End Set
    End Property
#End Region

#Region "METHODS"
    Sub Search()
        Try
            ' Runs on the background thread; exceptions are swallowed so the thread ends quietly,
            ' and an abort still ends it because ThreadAbortException is raised again after the
            ' catch.
            cEngine.Search()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "EVENT HANDLERS"
    Private Sub frmHomeSearch_FormClosed( _
    ByVal sender As Object, _
    ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops a running search before the handler is detached, so the engine cannot call back
        ' into a closed form.
        If cEngine.Running Then thrBackgroundSearch.Abort()
        RemoveHandler cEngine.eRunningChanged, AddressOf cEngine_eRunningChanged
        thrBackgroundSearch = Nothing
    End Sub

    Private Sub frmHomeSearch_FormClosing( _
    ByVal sender As Object, _
    ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim res As clEvent.MsgBoxResult

        ' Closing is only questioned while a search runs; when event 207 is generated and shown,
        ' any answer other than Yes keeps the form open.
        If cEngine.Running _
        AndAlso BaseApp.Current.EventMan.Generate(207) Then
            res = BaseApp.Current.EventMan.Display
            If Not res = clEvent.MsgBoxResult.Yes Then e.Cancel = True
        End If
    End Sub

    Private Sub frmHomeSearch_Load( _
      ByVal sender As Object, _
      ByVal e As EventArgs) _
      Handles Me.Load
        ' The engine takes its connection from the application's connection named "Search Engine".
        cEngine.ConnectionString = BaseApp.Current.ConnectionMan.MyConnection("Search Engine").ConnectionString
        cEngine.SearchedText = SearchedText
        ' Browsers with a major version of 5 or lower get the classic generator; any later version
        ' gets the standard one.
        If BaseApp.Current.EventMan.IEVersion.Major <= 5 Then
            htmGen = New clHomeGeneratorClassic
        Else
            htmGen = New clHomeGenerator
        End If
        ' When Init fails, no search thread is started and the generator's own document text is
        ' shown instead of the temp page.
        If htmGen.Init(cEngine) Then
            webHome.AllowWebBrowserDrop = False
            webHome.IsWebBrowserContextMenuEnabled = False
            webHome.WebBrowserShortcutsEnabled = False
            webHome.AllowNavigation = True
            ' Exposes the generator to the page's scripts, which is how links and buttons on the
            ' page raise the generator events handled below.
            webHome.ObjectForScripting = htmGen
            webHome.ScriptErrorsSuppressed = True
            webHome.Navigate(htmGen.TempFile)
            ' With timer refresh off, the timer stays disabled and updates come through
            ' htmGen_eRefreshNode instead.
            timRefresh.Enabled = My.Settings.SearchTimerRefresh
            thrBackgroundSearch = New Thread(AddressOf Search)
            With thrBackgroundSearch
                .Name = "BackgroundSearch"
                .IsBackground = True
                .Priority = ThreadPriority.Lowest
                .Start()
            End With
        Else
            webHome.DocumentText = htmGen.DocumentText
        End If
    End Sub

    Private Sub tbrHomeSettings_Click( _
    ByVal sender As Object, _
    ByVal e As EventArgs) Handles tbrHomeSettings.Click, mnuStrumentiHomeSettings.Click
        Using frm As New frmProxySettings

            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub webHome_Navigating( _
    ByVal sender As System.Object, _
    ByVal e As WebBrowserNavigatingEventArgs) _
    Handles webHome.Navigating
        ' Only file URLs, such as the generated temp page, and the blank page that DocumentText
        ' loads first load in place. Any other link is cancelled and offered to htmGen first. If
        ' htmGen does not handle it, it opens in a new window.
        If Not e.Url.IsFile AndAlso e.Url.ToString <> "about:blank" Then
            e.Cancel = True
            If Not htmGen.Navigate(e.Url) _
            Then _
            webHome.Navigate(e.Url, True)
        End If
    End Sub

    Private Sub webHome_StatusTextChanged( _
    ByVal sender As Object, _
    ByVal e As EventArgs) Handles webHome.StatusTextChanged
        ' Mirrors the browser's status text, such as a hovered link, into the application's
        ' panInfo indicator.
        BaseApp.Current.EventMan.Indicate("panInfo", webHome.StatusText)
    End Sub

    Private Sub htmGen_eAbortBackgroundThread( _
    ByVal sender As Object, _
    ByVal e As CancelEventArgs) Handles htmGen.eAbortBackgroundThread
        Dim res As clEvent.MsgBoxResult

        Try
            ' A running search is stopped only after the event 3007 prompt is answered Yes. An
            ' idle one is restarted only after the event 3009 prompt gets Yes: the generator is
            ' reset, a fresh thread is started and the timer is enabled again. Setting e.Cancel
            ' tells the generator the request was refused.
            If cEngine.Running Then
                If BaseApp.Current.EventMan.Generate(3007) Then
                    res = BaseApp.Current.EventMan.Display
                    If Not res = clEvent.MsgBoxResult.Yes Then
                        e.Cancel = True
                    Else
                        thrBackgroundSearch.Abort()
                    End If
                End If
            Else
                If BaseApp.Current.EventMan.Generate(3009) Then
                    res = BaseApp.Current.EventMan.Display
                    If Not res = clEvent.MsgBoxResult.Yes Then
                        e.Cancel = True
                    Else
                        htmGen.Reset()
                        thrBackgroundSearch = Nothing
                        thrBackgroundSearch = New Thread(AddressOf Search)
                        With thrBackgroundSearch
                            .Name = "BackgroundSearch"
                            .IsBackground = True
                            .Priority = ThreadPriority.Lowest
                            .Start()
                        End With
                        timRefresh.Enabled = My.Settings.SearchTimerRefresh
                    End If
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    Private Sub htmGen_eOpenForm( _
    ByVal sender As Object, _
    ByVal e As WinManager.OpenFormEventArgs) Handles htmGen.eOpenForm
        If e.HasParameters Then
            Dim gdGUIDSelection As Guid = Guid.Empty

            ' A GUIDSEL parameter makes the item visible and selected in the tree before the form
            ' itself is opened.
            If e.Parameters.TryGetValue("GUIDSEL", gdGUIDSelection) Then _
            WinManager.WinMan.Current.EnsureVisibleInTree(e.Object, gdGUIDSelection, False, True)
        End If
        WinManager.WinMan.Current.Open(e)
    End Sub
    Private Sub htmGen_eOpenHome( _
    ByVal sGUID As String) Handles htmGen.eOpenHome

        ' New Guid throws FormatException if sGUID is not in GUID format.
        WinManager.WinMan.Current.EnsureVisibleInTree("Macchina", New Guid(sGUID), True, True)
    End Sub

    Private Sub htmGen_eRefresh( _
    ByVal iPageNumber As Integer) Handles htmGen.eRefresh
        webHome.Refresh()
    End Sub

    Private Sub htmGen_eRefreshNode(ByVal sNodeName As String) Handles htmGen.eRefreshNode

        Try
            ' delRefreshNode is only set when timer refresh is off, so in timer mode these events
            ' change nothing.
            If Not delRefreshNode Is Nothing Then Invoke(delRefreshNode, sNodeName)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cEngine_eRunningChanged()
        Try
            ' RefreshTitle is passed by name as text, so renaming that method means changing this
            ' string too.
            BaseApp.Current.ThreadSafeCalls.InvokeSafeMethod2(True, Me, Me, "RefreshTitle", Nothing)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "FUNCTIONS"
    Public Sub RefreshNode( _
    ByVal sNodeName As String)
        Try
            ' The generator's default indexer returns the HTML for the named element. The "pages"
            ' links are also copied into "pagesbottom" so the top and bottom page bars match. A
            ' failure, for example before the document has loaded, is swallowed.
            webHome.Document.All.Item(sNodeName).InnerHtml = htmGen(sNodeName)
            If sNodeName = "pages" Then webHome.Document.All.Item(sNodeName & "bottom").InnerHtml = htmGen(sNodeName)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub RefreshPage()
        Dim sPages As String

        Try
            webHome.Document.All.Item("status").InnerHtml = htmGen("status")
            webHome.Document.All.Item("results").InnerHtml = htmGen("results")
            ' The page links are built once and written to both the top and bottom bars.
            sPages = htmGen("pages")
            webHome.Document.All.Item("pages").InnerHtml = sPages
            webHome.Document.All.Item("pagesbottom").InnerHtml = sPages
            RefreshTitle()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub RefreshTitle()
        Dim sTitle As String

        If Not webHome.Document Is Nothing Then
            sTitle = PageTitle
            ' Example: with title "Risultati", a running search shows "Risultati (in corso...)"
            ' and a finished one with 12 rows shows "Risultati (12)". The bracket text is passed
            ' through BaseApp.GetString, and an empty title falls back to "Cerca" in the same way.
            If Not String.IsNullOrEmpty(sTitle) Then
                If cEngine.Running Then
                    sTitle &= " (" & BaseApp.GetString("in corso") & "...)"
                Else
                    sTitle &= " (" & cEngine.ResultsTable.Rows.Count & ")"
                End If
            Else
                sTitle = BaseApp.GetString("Cerca")
            End If
            MyBase.Text = sTitle
            ' Both the window caption and the dock tab show the same title.
            TabText = sTitle
        End If
    End Sub

    Private Sub timRefresh_Tick( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles timRefresh.Tick
        Dim boRunning As Boolean

        ' The timer is stopped while the page is redrawn so that 50 ms ticks cannot pile up behind
        ' a slow refresh. It is switched back on only if the search thread lived before the redraw
        ' (from its start, before the engine reports running), so the tick after it ends draws the
        ' final results and then stops.
        boRunning = thrBackgroundSearch.IsAlive
        timRefresh.Enabled = False
        RefreshPage()
        timRefresh.Enabled = boRunning
    End Sub
#End Region

#Region "BUILDERS"
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' The timer and node event update modes are exclusive: the delegate exists only when timer
        ' refresh is off.
        If Not My.Settings.SearchTimerRefresh Then
            delRefreshNode = New RefreshNodeDelegate(AddressOf RefreshNode)
        Else
            delRefreshNode = Nothing
        End If
        hlpProv.HelpNamespace = BaseApp.HelpFile
        hlpProv.SetHelpKeyword( _
            Me, _
            "cem4_Rapida_Finestre_Ricerca.htm")
        hlpProv.SetHelpNavigator(Me, HelpNavigator.Topic)
        hlpProv.SetShowHelp(Me, True)
        ' The engine is created here, not in Load, because the SearchedText and CriteriaTables
        ' properties use it before the form loads. Its handler is attached by hand, so FormClosed
        ' must remove it.
        cEngine = New clSQLSearchEngine
        AddHandler cEngine.eRunningChanged, AddressOf cEngine_eRunningChanged
    End Sub
#End Region

End Class
