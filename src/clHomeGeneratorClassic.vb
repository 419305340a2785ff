Imports DOL.DHtml.DHtmlParser
Imports DOL.DHtml.DHtmlParser.Node
Imports Jallavik.Macchine.Datasets
Imports Jallavik.DataObjects.Library
Imports System.Threading
Imports System.Text
Imports Jallavik.Framework.Data
Imports Jallavik.Framework.Core
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Core.UriTemplate
Imports System.Net

''' <summary>
''' Classe che specializza <see cref="absHomeGenerator"/> e si occupa di generare le pagine HTML che verranno poi caricate nell'ActiveX.
''' </summary>
''' <remarks>
''' Per expandere il numero di pagine previste, occorre aggiungere nelle funzioni
''' <see cref="GoToPage"/> (e relative variante), le istruzioni per la generazione della nuova pagina HTML.
''' </remarks>
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class clHomeGeneratorClassic
    Inherits absHomeGenerator

    ''' <summary>
    ''' Every data load in this class gets its data object from this one factory by name, including
    ''' "Macchina", "Norma", "FascicoloTecnico" and "docFTASScheda". The loaded data always goes
    ''' into the inherited ds dataset.
    ''' </summary>
    Private factory As New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)

    ''' <summary>
    ''' Search engine (opzionale)
    ''' </summary>
    ''' <remarks></remarks>
    Private cEngine As absSearchEngine = Nothing

    ''' <summary>
    ''' In Visual Basic, field initializers run right after MyBase.New and before the rest of this
    ''' body. So parHTML already exists when htmPagina is built on it here. Init later loads the
    ''' page templates into this same document.
    ''' </summary>
    Public Sub New()
        MyBase.New
        htmPagina = New DHtmlDocument(parHTML)

    End Sub

#Region " Parser HTML "

    ''' <summary>
    ''' This parser backs htmPagina through the constructor. priGeneraElencoPagineRicerche also uses
    ''' it directly to turn the generated page-list HTML into nodes.
    ''' </summary>
    Private WithEvents parHTML As New DOL.DHtml.DHtmlParser.DHtmlGeneralParser

#End Region

#Region " Elementi della pagina "

    ''' <summary>
    ''' Holds the loaded template. FavouriteNodes keeps references into its tree, so changing those
    ''' nodes changes this document. It is saved to TempFile after each rebuild, and that file is
    ''' what the view reloads.
    ''' </summary>
    Private htmPagina As DHtmlDocument

#End Region

#Region " Template degli indirizzi "

    ''' <summary>
    ''' URL per gli oggetti
    ''' </summary>
    ''' <remarks></remarks>
    Private upObjectURI As UriPattern = UriPattern.Create(
                         "http://object.cem/{Finestra}" & _
                         "?Oggetto={Oggetto}" & _
                         "&GUID={GUID}" & _
                         "&GUIDSEL={GUIDSEL}")

#End Region

#Region " News in background "

    ''' <summary>
    ''' Stays Nothing until the News page is first shown, then holds the fetch thread. It is cleared
    ''' again only when the fetch fails, so a failed fetch can be retried. A successful fetch leaves
    ''' it set, so no second thread is ever started.
    ''' </summary>
    Private thrBackgroundNews As Thread = Nothing
    ''' <summary>
    ''' Empty until the background fetch succeeds. From then on the News page serves this HTML
    ''' without fetching again.
    ''' </summary>
    Private sLoadedNews As String = String.Empty
    ''' <summary>
    ''' Set by the background thread when the fetch fails. The next News render takes it exactly
    ''' once, clears it and throws it into GoToPage's error handling.
    ''' </summary>
    Private exLoadedNews As Exception = Nothing
    ' Pagina vista (l'ultima chiesta a GoToPage): le news recuperate in background la rigenerano solo se e' quella delle news
    Private iPaginaVista As Integer = -1

#End Region

#Region  " Ricerca "

    ''' <summary>
    ''' Elenco delle pagine della ricerca
    ''' </summary>
    ''' <remarks></remarks>
    Private lisSearchPages As List(Of String) = Nothing

    ''' <summary>
    ''' Numero di risultati per pagina
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RESULTS_PER_PAGE As Integer = 20

    ''' <summary>
    ''' Indice (base 0) della pagina vista
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SearchPageIndex() As Integer
        Get
            ' Zero-based index of the result page now shown in the "results" node.
            Return iSearchPageIndex
        End Get
        Set(ByVal iValue As Integer)
            ' The value is stored before the range check. An out-of-range index is therefore kept.
            ' The page list is still redrawn, with no number shown as current, but the results
            ' node is left as it was.
            iSearchPageIndex = iValue

            ' Both sides of this And are evaluated. lisSearchPages must therefore already exist,
            ' and only the search overload of Init creates it.
            If iSearchPageIndex >= 0 And iSearchPageIndex < lisSearchPages.Count Then

                ' Replaces the whole content of the results node with the parsed fragment of the
                ' chosen page. Each list entry holds the concatenated boxes of up to
                ' RESULTS_PER_PAGE results.
                FavouriteNodes("results").Nodes.Clear()
                Dim oDocument As New DOL.DHtml.DHtmlParser.DHtmlDocument

                oDocument.LoadHtml(lisSearchPages.Item(iSearchPageIndex))

                For Each oNode As DOL.DHtml.DHtmlParser.Node.DHtmlNode In oDocument.Nodes
                    FavouriteNodes("results").Nodes.Add(oNode)

                Next

            End If

            ' Redraws the page links so the newly chosen index shows as plain text and the other
            ' pages as links.
            priGeneraElencoPagineRicerche()

            ' Only the two changed nodes are pushed to the view; the whole page is not reloaded.
            OnRefreshNode("pages")
            OnRefreshNode("results")

        End Set

    End Property
    ''' <summary>
    ''' Starts at 0, the first result page. cEngine_eAppendResult sets it back to 0 while only one
    ''' page exists.
    ''' </summary>
    Private iSearchPageIndex As Integer = 0

    ''' <summary>
    ''' Set only after a template loads and priInitNodi succeeds. Once true, both Init overloads
    ''' skip all work and just return True.
    ''' </summary>
    Private boInit As Boolean = False

#End Region

#Region " Inizializzazione "

    ''' <summary>
    ''' Inizializza il motore HTML e le variabili interne e carica la home-page
    ''' </summary>
    ''' <param name="iStartupPage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Init(ByVal iStartupPage As Integer) As Boolean

        ' When already initialised, nothing is reloaded and the start page argument is ignored.
        If boInit = False Then

            Dim sFolder As String
            Dim sIndexFile As String

            ' The templates are read from Resources\WEB under the application folder. Relative
            ' image paths in the generated HTML, such as img/cloud.png, also resolve against this
            ' folder because TempFile is saved here.
            sFolder = Application.StartupPath & "\Resources\WEB\"
            sIndexFile = ""
            ' An empty machine GUID selects the general home template. Any other GUID selects the
            ' machine home template. Each has its own TempFile, so the two modes never overwrite
            ' each other's output.
            If System.Guid.Empty.Equals(Me.GUIDMacchina) = True Then
                Me.TempFile = sFolder & "index.tmp.html"
                sIndexFile = "index-old.html"

            Else
                Me.TempFile = sFolder & "indexm.tmp.html"
                sIndexFile = "indexm-old.html"

            End If

            Try

                ' The load must succeed before priInitNodi can find the title, menu and content
                ' nodes. GoToPage is called with False so it builds and saves the start page but
                ' does not ask the view to refresh during initialisation.
                htmPagina.Load(sFolder & sIndexFile)
                If priInitNodi() = True Then
                    GoToPage(iStartupPage, False)

                    boInit = True

                End If

            Catch ex As Exception

                ' On any failure the template is not used. An error page with the message, the
                ' folder and the stack trace goes into sbDocumentText instead. boInit stays False,
                ' so the call returns False and a later Init tries the load again.
                sbDocumentText = New StringBuilder(1024)
                If System.Guid.Empty.Equals(Me.GUIDMacchina) Then
                    sbDocumentText.Append("<html><head>")
                    sbDocumentText.AppendFormat("<title>{0} Home - Errore di caricamento</title>", BaseApp.Current.PublicName)
                    sbDocumentText.Append("</head><body>")
                    sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                    sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, sFolder, ex.StackTrace)
                    sbDocumentText.Append("</body></html>")

                Else
                    sbDocumentText.Append("<html><head>")
                    sbDocumentText.Append("<title>Home Macchina - Errore di caricamento</title>")
                    sbDocumentText.Append("</head><body>")
                    sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                    sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, sFolder, ex.StackTrace)
                    sbDocumentText.Append("</body></html>")

                End If

            End Try

        End If

        ' True only when the template loaded, the favourite nodes were found and the start page
        ' was built.
        Return boInit

    End Function

    ''' <summary>
    ''' Starts on page index 0 of whichever menu the machine GUID selects.
    ''' </summary>
    Public Overrides Function Init() As Boolean
        Return Me.Init(0)

    End Function

    ''' <summary>
    ''' Sets up the search results page. Results and status arrive later through the engine's events
    ''' and are added to the already loaded template.
    ''' </summary>
    Public Overrides Function Init(ByVal cExternalEngine As absSearchEngine) As Boolean

        If boInit = False Then
            Dim sFolder As String
            Dim sIndexFile As String

            ' This overload always uses the search template and its own temp file, whatever the
            ' machine GUID.
            sFolder = String.Concat(Application.StartupPath, "\Resources\WEB\")
            sIndexFile = ""
            ' sIndexFile is assigned twice; only this second value is used.
            Me.TempFile = String.Concat(sFolder, "search.tmp.html")
            sIndexFile = "search-old.html"

            Try
                Dim parElement() As DHtmlElement = Nothing
                Dim oNode As DHtmlNode
                Dim oDiv As DHtmlElement
                Dim sID As String
                Dim oElement As DHtmlElement
                Dim oText As DHtmlText

                Try
                    ' The engine is stored before priInitNodi runs. The non-Nothing cEngine makes
                    ' priInitNodi point every menu link at "#inizio" instead of a menu.cem page.
                    cEngine = cExternalEngine
                    ' A fresh, empty list of result pages. cEngine_eAppendResult fills it, and
                    ' SearchPageIndex reads from it.
                    lisSearchPages = New List(Of String)
                    ' The handlers are attached before the template loads. If the load then fails,
                    ' boInit stays False but the handlers remain attached to the engine.
                    AddHandler cEngine.eAppendResult, AddressOf cEngine_eAppendResult
                    AddHandler cEngine.eChangeStatus, AddressOf cEngine_eChangeStatus

                    htmPagina.Load(sFolder & sIndexFile)
                    If priInitNodi() = True Then
                        ' Scans the direct children of the content div and registers those with id
                        ' "status", "results" or "pages". The status handler, the page list and
                        ' SearchPageIndex look these three nodes up by key. An id that is missing
                        ' simply leaves its key unregistered.
                        For Each oNode In FavouriteNodes("content").Nodes
                            If TypeOf oNode Is DHtmlElement Then
                                oDiv = CType(oNode, DHtmlElement)
                                If oDiv.Attributes.HasAttribute("id") Then
                                    sID = oDiv.Attributes("id").Value

                                    If sID = "status" Or sID = "results" Or sID = "pages" Then FavouriteNodes(sID) = oDiv

                                End If

                            End If
                        Next

                        ' Only the first child of each element is changed, and only when it is a
                        ' text node. Both the window title and the h2 get the same "Cerca '<text>'
                        ' " wording.
                        parElement = New DHtmlElement() {FavouriteNodes("title"), FavouriteNodes("h2")}

                        For Each oElement In parElement
                            If Not oElement.Nodes(0) Is Nothing Then
                                If TypeOf oElement.Nodes(0) Is DHtmlText Then
                                    oText = CType(oElement.Nodes(0), DHtmlText)

                                    If oElement.Name = "title" Then
                                        oText.Text = String.Concat("Cerca '", Me.cEngine.SearchedText, "' ")

                                    ElseIf oElement.Name = "h2" Then
                                        oText.Text = String.Concat("Cerca '", Me.cEngine.SearchedText, "' ")

                                    End If

                                End If

                            End If

                        Next

                        boInit = True

                    End If

                Catch ex As Exception

                    ' Same error page as the home Init. The title depends on the machine GUID even
                    ' though the search template was the one that failed.
                    sbDocumentText = New StringBuilder(1024)
                    If System.Guid.Empty.Equals(Me.GUIDMacchina) Then
                        sbDocumentText.Append("<html><head>")
                        sbDocumentText.AppendFormat("<title>{0} Home - Errore di caricamento</title>", BaseApp.Current.PublicName)
                        sbDocumentText.Append("</head><body>")
                        sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                        sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, sFolder, ex.StackTrace)
                        sbDocumentText.Append("</body></html>")

                    Else
                        sbDocumentText.Append("<html><head>")
                        sbDocumentText.Append("<title>Home Macchina - Errore di caricamento</title>")
                        sbDocumentText.Append("</head><body>")
                        sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                        sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, sFolder, ex.StackTrace)
                        sbDocumentText.Append("</body></html>")

                    End If

                End Try

            Finally
                ' The Finally block runs after a caught failure too. The save and the view refresh
                ' happen only when initialisation fully succeeded, and the view is asked to reload
                ' page 0.
                If boInit = True Then
                    Me.htmPagina.Save(Me.TempFile)

                    'Aggiorna la WEB view con la nuova pagina
                    OnRefresh(0)

                End If
            End Try

        End If

        ' True once the search page is initialised; False after a failed load or a missing node.
        Return boInit

    End Function

    ''' <summary>
    ''' Writes the engine's status text into the first text node of each element child of the status
    ''' div, then refreshes just that node. Any exception is swallowed so a failure here never
    ''' returns into the engine's event.
    ''' </summary>
    Private Sub cEngine_eChangeStatus(ByVal sStatus As String)

        Try
            Dim oNode As DHtmlNode
            Dim oDiv As DHtmlElement
            Dim oText As DHtmlText

            For Each oNode In FavouriteNodes("status").Nodes
                If TypeOf oNode Is DHtmlElement Then
                    oDiv = CType(oNode, DHtmlElement)

                    If oDiv.Nodes.Count > 0 Then
                        If TypeOf oDiv.Nodes(0) Is DHtmlText Then
                            oText = CType(oDiv.Nodes(0), DHtmlText)
                            oText.Text = sStatus

                        End If

                    End If

                End If

            Next

            OnRefreshNode("status")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Called once per search hit. It builds an HTML box for the row, with an "Apri" link chosen
    ''' from the row's table, and adds the box to the current result page. Every RESULTS_PER_PAGE
    ''' hits it starts a new page.
    ''' </summary>
    Private Sub cEngine_eAppendResult(ByVal rowResult As DataRow)

        Dim gGUID As Guid
        Dim iIndex As Integer
        Dim sBox As String

        sBox = ""
        ' The number in the box heading is the row count of the engine's results table at the
        ' moment the event fires, not a counter kept by this class.
        iIndex = Me.cEngine.ResultsTable.Rows.Count
        ' "Chiave" must hold a Guid; any other value makes the cast throw out of the handler.
        gGUID = CType(rowResult("Chiave"), Guid)
        Dim sTableName As String
        Dim sURL As String = ""
        sTableName = rowResult("Tabella").ToString
        ' The table name is matched in lower case, but the original casing is what goes into the
        ' URL. For example, a "Requisito" row gets a Norma document link on its parent
        ' "ChiaveParent" with the requisito itself selected.
        Select Case sTableName.ToLower
            Case "azienda", "progetto", "norma"
                sURL = CreateURL(sTableName, gGUID, enTipoFinestraLink.Gestione)

            Case "macchina"
                sURL = CreateURL(sTableName, gGUID, enTipoFinestraLink.Home)

            Case "fascicolotecnico"
                Dim gGUIDFT As Guid

                gGUIDFT = CType(rowResult("ChiaveParent"), Guid)
                sURL = CreateURL("FascicoloTecnico", gGUIDFT, gGUID, enTipoFinestraLink.Documento)

            Case "docftmcdato"
                Dim gGUIDMC As Guid

                gGUIDMC = CType(rowResult("ChiaveParent"), Guid)
                sURL = CreateURL("docFTMC", gGUIDMC, gGUID, enTipoFinestraLink.Documento)

            Case "docftasscheda"
                Dim gGUIDAS As Guid

                gGUIDAS = CType(rowResult("ChiaveParent"), Guid)
                sURL = CreateURL("docFTAS", gGUIDAS, gGUID, enTipoFinestraLink.Documento)

            Case "docftasschedavr"
                Dim gGUIDVR As Guid
                Dim gGUIDAS As Guid

                gGUIDVR = CType(rowResult("ChiaveParent"), Guid)
                ' The parent here is a scheda, so priGetASGUID looks up that scheda's document.
                ' The link opens that docFTAS document with the scheda selected. The hit row's own
                ' GUID is not used in this case.
                gGUIDAS = Me.priGetASGUID(gGUIDVR)
                sURL = CreateURL("docFTAS", gGUIDAS, gGUIDVR, enTipoFinestraLink.Documento)

            Case "requisito"
                Dim gGUIDNO As Guid

                gGUIDNO = CType(rowResult("ChiaveParent"), Guid)
                sURL = CreateURL("Norma", gGUIDNO, gGUID, enTipoFinestraLink.Documento)

            ' These tables get no object link; "Apri" just jumps to the "#inizio" anchor.
            Case "frablob", "docftesterno"
                sURL = "#inizio"

            Case "docftdc", "docftdf", "docftmc", "docftas"
                sURL = CreateURL(sTableName, gGUID, enTipoFinestraLink.Documento)

            Case "norcartello", "norpericolo"
                ' These open the document with an empty main GUID and select the hit through
                ' GUIDSEL.
                sURL = CreateURL(sTableName, Guid.Empty, gGUID, enTipoFinestraLink.Documento)

            Case Else
                sURL = "#inizio"

        End Select

        ' Fields 0 to 3 are the index, the table description, the CI and the link. The row's DS
        ' text then closes the box on the next statement.
        sBox = String.Format("<div id=""resultitem""><h3>{0}) {1}: {2}</h3>" & _
                             "<p><a href=""{3}"">Apri</a> - <a href=""#inizio"">Inizio</a></p>",
                             iIndex, rowResult("TabellaDS").ToString, rowResult("CI").ToString, sURL)

        sBox = sBox & String.Format("{0}</div><p></p>",
                             rowResult("DS").ToString)
        ' A count of 0 means a new page must start: the box becomes a new list entry and the page
        ' links are rebuilt to show it. Otherwise the box is appended to the last page's HTML.
        If Me.ResultsInPage = 0 Then
            Me.lisSearchPages.Add(sBox)

            Me.priGeneraElencoPagineRicerche()

        Else
            Dim sOldValue As String

            sOldValue = Me.lisSearchPages.Item(Me.lisSearchPages.Count - 1)
            sOldValue = sOldValue & sBox
            Me.lisSearchPages.Item(Me.lisSearchPages.Count - 1) = sOldValue

        End If

        ' The getter wraps at RESULTS_PER_PAGE. With 20 per page, after the 20th hit the field
        ' holds 20. On the 21st hit the read at the If returns 0, so a second page starts, and
        ' this line sets the count to 1.
        Me.ResultsInPage = Me.ResultsInPage + 1
        ' While only one page exists, each hit re-renders page 0 so the first page fills in live.
        ' Later pages show only as links until the user picks one.
        If Me.lisSearchPages.Count = 1 Then
            Me.SearchPageIndex = 0

        End If

    End Sub

    ''' <summary>
    ''' Number of boxes in the last page of lisSearchPages. It is reset only through the getter
    ''' below.
    ''' </summary>
    Private iResultsInPage As Integer = 0
    ''' <summary>
    ''' Reading this property has a side effect: a count that reached RESULTS_PER_PAGE is reset to 0
    ''' before it is returned.
    ''' </summary>
    Protected Property ResultsInPage() As Integer
        Get
            If iResultsInPage >= RESULTS_PER_PAGE Then iResultsInPage = 0
            Return Me.iResultsInPage

        End Get
        Set(ByVal value As Integer)
            Me.iResultsInPage = value
        End Set
    End Property

#End Region

#Region " Sync Database "

    ''' <summary>
    ''' Refills ds with the machine data. In general mode the key is Nothing; in machine mode it is
    ''' the machine's GUID, with more tables named. Any exception is swallowed and reported only as
    ''' a False result.
    ''' </summary>
    Public Overrides Function SyncMacchine() As Boolean
        Dim boResult As Boolean

        boResult = False

        Try
            Dim oData As IDataObject(Of DataSet)
            Dim oCommand As DataObjectCommand
            oData = factory.Create("Macchina")

            'CARICA L'ELENCO DELLE MACCHINE SU CUI LAVORARE
            oCommand = Nothing
            ' An empty GUID loads the list for the general home. A set GUID loads that machine
            ' together with its technical file and report header tables.
            If GUIDMacchina = Guid.Empty Then
                oCommand = New DataObjectCommand("GetMacchine", Nothing, "Macchina", "relMacchinaNorma", "Statistiche")
            Else
                oCommand = New DataObjectCommand("GetMacchine", GUIDMacchina, "Macchina", "relMacchinaNorma", "FascicoloTecnico", "ReportHeaderViewer", "Statistiche")

                ' In machine mode the norms are filled into ds first, and the machine fill
                ' follows.
                Dim oDataNorma As IDataObject(Of DataSet) = factory.Create("Norma")
                Dim oCommandNorma = New DataObjectCommand("SyncNorme", Nothing, "Norma", "Statistiche")
                oDataNorma.Fill(ds, oCommandNorma)

            End If

            ' The table names passed to DataObjectCommand tell the fill which tables of ds it
            ' covers.
            oData.Fill(ds, oCommand)
            boResult = True

        Catch ex As Exception
            'Non carica nulla
        End Try

        Return boResult

    End Function

    ''' <summary>
    ''' Writes the machine rows held in ds back through the "UpdateMacchine" command. Unlike
    ''' SyncMacchine, a failure is reported to the user through the application's event manager
    ''' before False is returned.
    ''' </summary>
    Public Overrides Function UpdateMacchine() As Boolean
        Dim boResult As Boolean

        boResult = False

        Try
            Dim oData As IDataObject(Of DataSet)
            Dim oCommand As DataObjectCommand
            oData = factory.Create("Macchina")

            'CARICA L'ELENCO DELLE MACCHINE SU CUI LAVORARE
            oCommand = Nothing
            ' The two branches differ only in the key: Nothing for the general home, the machine's
            ' GUID otherwise.
            If GUIDMacchina = Guid.Empty Then
                oCommand = New DataObjectCommand("UpdateMacchine", Nothing, "Macchina", "relMacchinaNorma", "Statistiche")
            Else
                oCommand = New DataObjectCommand("UpdateMacchine", GUIDMacchina, "Macchina", "relMacchinaNorma", "Statistiche")
            End If

            oData.Update(ds, oCommand)
            boResult = True

        Catch ex As Exception
            BaseApp.Current.EventMan.Generate(ex)
            BaseApp.Current.EventMan.Display()
        End Try

        Return boResult

    End Function

#End Region

#Region " Gestione dei link "

#Region " Creazione del link "

    ''' <summary>
    ''' Crea un link a partire da parametri posizionali
    ''' </summary>
    ''' <param name="iPagina">Pagina da aprire</param>
    ''' <param name="sPara">Parametri della pagina</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function CreateURL(ByVal iPagina As enHomeMenu, ByVal ParamArray sPara() As String) As String
        Dim sLink As String
        Dim sParameters As String
        Dim iLast As Integer
        Dim iPara As Integer

        'Calcola il link base
        sLink = CInt(iPagina).ToString

        'Calcola i parametri
        sParameters = ""
        If sPara.Length > 0 Then
            iLast = sPara.Length - 1
            For iPara = 0 To iLast
                sParameters = sParameters & sPara(iPara)
            Next

        End If

        'Compone il link
        Return (New System.UriBuilder("http:", "menu.cem", 80, sLink, "?" & sParameters)).Uri.ToString

    End Function

    ''' <summary>
    ''' Crea un link che apra un documento o apra un form di proprieta
    ''' </summary>
    ''' <param name="sOggetto">Tipo di oggetto da aprire</param>
    ''' <param name="gGUID">GUID dell'oggetto</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function CreateURL(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal iFinestra As enTipoFinestraLink) As String
        ' Leaves nothing selected by passing an empty GUIDSEL.
        Return Me.CreateURL(sOggetto, gGUID, Guid.Empty, iFinestra)

    End Function

    ''' <summary>
    ''' Crea un link che apra un documento e lo predisponga per una selezione
    ''' </summary>
    ''' <param name="sOggetto">Tipo di oggetto da aprire</param>
    ''' <param name="gGUID">GUID dell'oggetto</param>
    ''' <param name="gGUIDSel">GUID dell'oggetto da selezionare una volta caricata la pagina</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function CreateURL(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal gGUIDSel As Guid, ByVal iFinestra As enTipoFinestraLink) As String
        'Calcola il link base
        Dim oValues As New Dictionary(Of String, String)
        ' The four values fill the placeholders of upObjectURI. Finestra is written as the enum's
        ' number, so Navigate can read it back with IsNumeric and CType. The GUIDs use the default
        ' Guid format, which New Guid parses again on the way back.
        Dim sLink As String = ""
        Dim oResolver As IResolver
        oValues.Add("Finestra", CType(iFinestra, Integer).ToString)
        oValues.Add("Oggetto", sOggetto)
        oValues.Add("GUID", gGUID.ToString)
        oValues.Add("GUIDSEL", gGUIDSel.ToString)
        ' The pattern is turned back into its template text and expanded with the dictionary, so
        ' each {name} in it is replaced by the matching value.
        sLink = upObjectURI.ToString

        'Compone il link
        oResolver = New DictionaryResolver(oValues)
        Return Jallavik.Framework.Core.UriTemplate.UriTemplate.Expand(sLink, oResolver)

    End Function

#End Region

#Region " Interpretazione dei link "

    ''' <summary>
    ''' Naviga sull'home a partire da una URL interna
    ''' </summary>
    ''' <param name="uURL">URL interna, relativa alla home</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Navigate(ByVal uURL As System.Uri) As Boolean
        ' Dispatches a link clicked in the view. menu.cem links rebuild a home page; object.cem
        ' links open windows or documents through the base class's On... calls. Any other host
        ' returns False.
        Dim boResult As Boolean
        Dim iPage As Integer
        Dim sPara() As String
        Dim oValues As Dictionary(Of String, String)
        Dim gGUID As Guid
        Dim gGUIDSel As Guid
        Dim iFinestra As enTipoFinestraLink
        Dim sOggetto As String

        boResult = False

        'Identifica la pagina
        If uURL.Host = "menu.cem" Then
            ' A link with no path segment after the host goes to page 0.
            iPage = 0
            If uURL.Segments.Length > 1 Then
                iPage = CInt(uURL.Segments(1).Substring(0, 1))

            End If

            'Aggancia l'URL al metodo corrispondente
            If uURL.Query <> "" Then
                ' The leading "?" is removed and the rest passed as one parameter. ?10 arrives as
                ' sPara(0) = "10", which the machine list pages read as their row limit.
                sPara = New String() {uURL.Query.Substring(1)}
                ' Menu links rebuild the page with auto refresh on, so the view reloads it and, in
                ' machine mode, ds is re-synchronised first.
                boResult = GoToPage(iPage, True, sPara)

            Else
                boResult = GoToPage(iPage)

            End If

        ElseIf uURL.Host = "object.cem" Then
            ' Splits the URL back into its Finestra, Oggetto, GUID and GUIDSEL values using the
            ' same pattern CreateURL expanded.
            oValues = upObjectURI.Parse(uURL.ToString)
            If oValues.ContainsKey("Finestra") Then

                ' Nothing is opened unless Finestra is present and numeric, and also only when
                ' Oggetto is present.
                If IsNumeric(oValues("Finestra")) Then
                    iFinestra = CType(oValues("Finestra"), enTipoFinestraLink)
                    gGUID = Guid.Empty
                    gGUIDSel = Guid.Empty
                    sOggetto = String.Empty
                    If oValues.ContainsKey("Oggetto") Then
                        sOggetto = oValues("Oggetto")

                        If oValues.ContainsKey("GUID") Then
                            ' A GUID value that is not a valid Guid string makes New Guid throw
                            ' out of Navigate.
                            gGUID = New Guid(oValues("GUID"))

                        End If

                        If oValues.ContainsKey("GUIDSEL") Then
                            gGUIDSel = New Guid(oValues("GUIDSEL"))
                        End If

                        Select Case iFinestra
                            Case enTipoFinestraLink.Documento
                                ' GUIDSEL reaches the document only through the environment
                                ' dictionary, and only when it is not empty.
                                If gGUIDSel <> Guid.Empty Then
                                    Dim oEnv As New Dictionary(Of String, Object)(1)

                                    oEnv.Add("GUIDSEL", gGUIDSel)

                                    OnOpenDOC(sOggetto, gGUID, oEnv)
                                Else
                                    OnOpenDOC(sOggetto, gGUID)

                                End If

                            Case enTipoFinestraLink.Gestione
                                ' Builds the titles, image list and row filter for the management
                                ' window. "CheckList" is shown as the Norma table limited to Tipo
                                ' 'CKL', while "Norma" shows every other type.
                                Dim oEnv As New Dictionary(Of String, Object), sFilter As String
                                sFilter = String.Empty

                                If sOggetto = "Utente" Then
                                    oEnv.Add("TitleWin", BaseApp.GetString("Gestione utenti"))
                                    oEnv.Add("TitleBig", BaseApp.GetString("Tutti gli utenti"))
                                    oEnv.Add("IMAGELIST.NAME", "UtentePrivilegio")
                                    oEnv.Add("IMAGELIST.FORMAT", "16;24;32;48;")

                                ElseIf sOggetto = "Norma" Then
                                    sFilter = " Tipo <> 'CKL' "
                                    oEnv.Add("TitleWin", BaseApp.GetString("Gestione norme"))
                                    oEnv.Add("TitleBig", BaseApp.GetString("Tutte le norme"))
                                    oEnv.Add("IMAGELIST.NAME", "NormaTipo")
                                    oEnv.Add("IMAGELIST.FORMAT", "16;24;32;48;")

                                ElseIf sOggetto = "CheckList" Then
                                    sOggetto = "Norma"
                                    sFilter = " Tipo = 'CKL' "
                                    oEnv.Add("TitleWin", BaseApp.GetString("Gestione check list"))
                                    oEnv.Add("TitleBig", BaseApp.GetString("Tutte le check list"))
                                    oEnv.Add("IMAGELIST.NAME", "NormaTipo")
                                    oEnv.Add("IMAGELIST.FORMAT", "16;24;32;48;")

                                Else
                                    oEnv.Add("TitleWin", BaseApp.GetString("Amministrazione") & " " & sOggetto)
                                    oEnv.Add("TitleBig", BaseApp.GetString("Amministrazione") & " " & sOggetto)
                                    oEnv.Add("IMAGELIST.NAME", "Stato" & sOggetto)
                                    oEnv.Add("IMAGELIST.FORMAT", "16;24;32;48;")

                                End If
                                ' In management windows the row to select is the link's main GUID,
                                ' not its GUIDSEL.
                                oEnv.Add("GUIDSEL", gGUID)

                                OnOpenMAN(sOggetto, String.Empty, sFilter, oEnv)

                            Case enTipoFinestraLink.Home
                                OnOpenHome(gGUID.ToString)

                            Case enTipoFinestraLink.NonApplicabile
                                ' The dialog result starts as None and is handed to OnOpenWIN
                                ' together with ds.
                                Dim dlgResult As System.Windows.Forms.DialogResult

                                dlgResult = DialogResult.None

                                'Purtroppo apre una maschera senza un menu se non si usa il TOOLNORME :P
                                OnOpenWIN(sOggetto, gGUID.ToString, ds, dlgResult)

                            Case enTipoFinestraLink.Proprieta
                                OnOpenPRO(sOggetto, gGUID)

                        End Select

                    End If
                End If

            End If

            ' Any object.cem link reports True, even when a value was missing and nothing was
            ' opened.
            boResult = True

        End If

        'Restituisce la presenza della pagina
        Return boResult

    End Function

#End Region

#End Region

#Region " Caricamento delle pagine "

    ''' <summary>
    ''' Builds the requested page as an HTML fragment in sbDocumentText and swaps it into the
    ''' template's content node. It then saves the template to TempFile and, when boAutoRefresh is
    ''' True, asks the view to reload. It returns False only if that last swap-and-save step fails.
    ''' </summary>
    Public Overloads Overrides Function GoToPage(ByVal iPagina As Integer, ByVal boAutoRefresh As Boolean, ByVal ParamArray sPara() As String) As Boolean
        Dim boResult As Boolean

        '''''''''''''''''''''''''''''''' ATTENZIONE ''''''''''''''''''''''''''''''''''''''' 
        ' La variabile sbDocumentText contiene la pagina pronta per essere visualizzata ';

        boResult = False
        ' A new builder on each call, so the page never carries text from the previous one.
        sbDocumentText = New StringBuilder(1024)
        ' Recorded before anything can fail, so the background news thread can tell whether the
        ' user is still on News when it finishes.
        iPaginaVista = iPagina

        Try
            'Aggiorna il menu
            priAggiornaMenu(iPagina)

            'Aggiorna il testo della pagina corrente
            FavouriteNodes("content").Nodes.Clear()
            ' An empty machine GUID renders the general home menu; any other renders the machine
            ' home menu. The same number therefore names different pages in the two modes.
            If System.Guid.Empty.Equals(Me.GUIDMacchina) Then
                sbDocumentText.AppendFormat("<h1>{0}</h1>", BaseApp.Current.PublicName)

                Select Case CType(iPagina, enHomeMenu)
                    Case enHomeMenu.Home
                        sbDocumentText.Append("<h2>Pagina iniziale</h2>")

                    Case enHomeMenu.MacchineRecenti
                        sbDocumentText.Append("<h2>Macchine recenti</h2>")

                    Case enHomeMenu.MacchineDaTerminare
                        sbDocumentText.Append("<h2>Macchine da terminare</h2>")

                    Case enHomeMenu.Normativa
                        sbDocumentText.Append("<h2>Normativa</h2>")

                    Case enHomeMenu.Amministrazione
                        sbDocumentText.Append("<h2>Amministrazione</h2>")

                    Case enHomeMenu.News
                        sbDocumentText.Append("<h2>News</h2>")

                    Case enHomeMenu.LinkEsterni
                        sbDocumentText.Append("<h2>Link esterni</h2>")

                End Select

                priGeneraHTMLPagina(sbDocumentText, CType(iPagina, enHomeMenu), sPara)

            Else
                ' Machine pages read ds directly, so a refreshing visit reloads the machine data
                ' first. A failed sync is swallowed by SyncMacchine and the page shows whatever ds
                ' already held.
                If boAutoRefresh = True Then
                    SyncMacchine()

                End If

                sbDocumentText.Append("<h1>Home Macchina</h1>")

                Select Case CType(iPagina, enHomeMacchina)
                    Case enHomeMacchina.Home
                        sbDocumentText.Append("<h2>Dati macchina</h2>")

                    Case enHomeMacchina.NormeApplicate
                        sbDocumentText.Append("<h2>Norme applicate</h2>")

                    Case enHomeMacchina.FascicoloTecnico
                        sbDocumentText.Append("<h2>Fascicolo tecnico</h2>")

                    Case enHomeMacchina.Documentazione
                        sbDocumentText.Append("<h2>Documentazione</h2>")

                    Case enHomeMacchina.Manutenzione
                        sbDocumentText.Append("<h2>Manutenzione</h2>")

                    Case enHomeMacchina.StatoAvanzamento
                        sbDocumentText.Append("<h2>Stato avanzamento</h2>")

                    Case enHomeMacchina.LinkEsterni
                        sbDocumentText.Append("<h2>Link esterni</h2>")

                End Select

                priGeneraHTMLPaginaMacchina(sbDocumentText, CType(iPagina, enHomeMacchina), sPara)

            End If

        Catch ex As System.Net.WebException
            sbDocumentText.Append("<h3>Errore di collegamento</h3>")
            sbDocumentText.Append("<p>Si e' verificato un errore in fase di caricamento della pagina Web.<br><br>")
            sbDocumentText.Append("<strong>Maggiori dettagli</strong><br>")
            sbDocumentText.AppendFormat("{0}<br>{1}.<br><br>", ex.Message, ex.Status.ToString)

            Dim pxProxy As WebProxy

            pxProxy = WebProxy.GetDefaultProxy()
            If Not pxProxy.Address Is Nothing Then
                sbDocumentText.Append("<p>Qualora il collegamento avvenga tramite proxy, assicurarsi che le impostazioni e le credenziali specificate siano corrette.")

            End If

        Catch ex As Exception
            sbDocumentText.Append("<h3>Errore di caricamento</h3>")
            sbDocumentText.Append("<p>Si e' verificato un errore in fase di caricamento della pagina.<br><br>")
            sbDocumentText.Append("<strong>Maggiori dettagli</strong><br>")
            sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, ex.Source, ex.StackTrace)

        Finally
            ' Runs after success and after a caught error alike. The fragment, whether the page or
            ' the error text, is parsed and attached to the content node, and then the template is
            ' saved. If this step fails, GoToPage returns False and the view is not refreshed.
            Try
                Dim oDoc As DHtmlDocument

                oDoc = New DHtmlDocument
                oDoc.LoadHtml(sbDocumentText.ToString())
                For Each oNode As DHtmlNode In oDoc.Nodes
                    FavouriteNodes("content").Nodes.Add(oNode)
                Next

                htmPagina.Save(Me.TempFile)

                'Aggiorna la WEB view con la nuova pagina
                If boAutoRefresh = True Then
                    OnRefresh(iPagina)
                End If

                boResult = True
            Catch ex As Exception

            End Try

        End Try

        'Restituisce il risultato dell'operazione
        Return boResult

    End Function

    ''' <summary>
    ''' Keeps no per-page state to discard, so this does nothing.
    ''' </summary>
    Public Overrides Sub Reset()

    End Sub

#End Region

#Region " Procedure per gestione dell'HTML "

    ''' <summary>
    ''' Finds the nodes the other methods edit and registers them in FavouriteNodes: the title, the
    ''' h2 and each menu link under "0", "1" and so on, plus the content div. Menu links get their
    ''' href and a class attribute here. It returns True when the html and body elements are found.
    ''' </summary>
    Private Function priInitNodi() As Boolean
        Dim boResult As Boolean
        Dim parNodi As DHtmlNodeCollection = Nothing
        Dim oParent As DHtmlElement = Nothing
        Dim parDIV() As DHtmlElement = New DHtmlElement(1) {}

        boResult = False

        'Carica i nodi preferiti
        parNodi = htmPagina.Nodes.FindByName("html")
        ' The first element found by name is taken as the document's html element.
        If Not parNodi Is Nothing AndAlso TypeOf parNodi(0) Is DHtmlElement Then
            oParent = CType(parNodi(0), DHtmlElement)

            ' Only the first head and the first title inside it are used; both loops exit after
            ' one pass.
            For Each oNode As DHtmlElement In oParent.Nodes.FindByName("head")
                For Each oChild As DHtmlElement In oNode.Nodes.FindByName("title")
                    FavouriteNodes("title") = oChild
                    Exit For

                Next
                Exit For

            Next

            parNodi = oParent.Nodes.FindByName("body")
            If Not parNodi Is Nothing AndAlso TypeOf parNodi(0) Is DHtmlElement Then
                oParent = CType(parNodi(0), DHtmlElement)

                parNodi = oParent.Nodes.FindByName("div")
                For Each oNode As DHtmlNode In parNodi
                    If TypeOf oNode Is DHtmlElement Then
                        ' The first div element in the body becomes parDIV(0), the header with the
                        ' h2 and the menu. Each later div overwrites parDIV(1), so it ends as the
                        ' last div, which is checked below as the content area.
                        If parDIV(0) Is Nothing Then
                            parDIV(0) = CType(oNode, DHtmlElement)
                        Else
                            parDIV(1) = CType(oNode, DHtmlElement)

                        End If

                    End If

                Next
                parNodi = parDIV(0).Nodes.FindByName("h2")
                If TypeOf parNodi(0) Is DHtmlElement Then
                    FavouriteNodes("h2") = CType(parNodi(0), DHtmlElement)

                End If

                ' The first div inside the header is taken as the menu container. Each of its
                ' element children is one menu entry.
                parNodi = parDIV(0).Nodes.FindByName("div")
                If TypeOf parNodi(0) Is DHtmlElement Then
                    oParent = CType(parNodi(0), DHtmlElement)

                End If

                ' Menu entries are numbered by position among element children only. With seven
                ' links, the keys "0" to "6" are registered, and priAggiornaMenu expects all
                ' seven.
                Dim iPos As Integer = 0
                For Each oNode As DHtmlNode In oParent.Nodes
                    If TypeOf oNode Is DHtmlElement Then
                        Dim oElement As DHtmlElement = CType(oNode, DHtmlElement)
                        If cEngine Is Nothing Then
                            ' In home mode each entry links to the menu page with its own index.
                            ' In search mode every entry only jumps to the "#inizio" anchor.
                            oElement.Attributes("href").Value = CreateURL(CType(iPos, enHomeMenu))
                        Else
                            oElement.Attributes("href").Value = "#inizio"
                        End If
                        ' An entry whose only attribute is the href gets an empty class attribute.
                        ' priAggiornaMenu can then set the class to "active" or "" without
                        ' checking that it exists.
                        If oElement.Attributes.Count = 1 Then
                            Dim oNewAttrib As New DOL.DHtml.DHtmlParser.DHtmlAttribute

                            oNewAttrib.Name = "class"
                            oNewAttrib.Value = ""
                            oElement.Attributes.Add(oNewAttrib)

                        End If

                        FavouriteNodes(CStr(iPos)) = oElement

                        iPos = iPos + 1

                    End If

                Next

                ' The last div is registered as the content area only when its first attribute has
                ' the value "content". GoToPage and the search Init both look up that key.
                If parDIV(1).Attributes(0).Value = "content" Then _
                FavouriteNodes("content") = parDIV(1)

                boResult = True

            End If

        End If

        Return boResult

    End Function

    ''' <summary>
    ''' Imposta il menu alla pagina attuale
    ''' </summary>
    ''' <param name="iPagina">Pagina di riferimento</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function priAggiornaMenu(ByVal iPagina As Integer) As Boolean
        ' Marks the menu entry for iPagina as active and sets the window title and h2 to the texts
        ' for that page. It returns nothing explicitly, so callers get the default False.
        Dim parOggetti() As DHtmlElement
        Dim parTesto(0 To 1) As String
        Dim iDiv As Integer

        ' Walks the fixed entries 0 to 6. An index outside that range leaves every entry inactive.
        For iDiv = 0 To 6
            If iDiv = iPagina Then
                FavouriteNodes(CStr(iDiv)).Attributes("class").Value = "active"

            Else
                FavouriteNodes(CStr(iDiv)).Attributes("class").Value = ""

            End If

        Next

        ' Slot 0 of parTesto is the window title and slot 1 the h2. A page number not listed below
        ' leaves both as Nothing.
        If System.Guid.Empty.Equals(Me.GUIDMacchina) Then
            Select Case CType(iPagina, enHomeMenu)
                Case enHomeMenu.Home
                    parTesto(0) = ""
                    parTesto(1) = "Pagina iniziale"

                Case enHomeMenu.MacchineRecenti
                    parTesto(0) = "Recenti"
                    parTesto(1) = "Macchine recenti"

                Case enHomeMenu.MacchineDaTerminare
                    parTesto(0) = "Da fare"
                    parTesto(1) = "Macchine da finire"

                Case enHomeMenu.Normativa
                    parTesto(0) = "Norme"
                    parTesto(1) = "Normativa"


                Case enHomeMenu.Amministrazione
                    parTesto(0) = "Admin"
                    parTesto(1) = "Amministrazioni"

                Case enHomeMenu.News
                    parTesto(0) = "News"
                    parTesto(1) = "Notizie online"

                Case enHomeMenu.LinkEsterni
                    parTesto(0) = "Link"
                    parTesto(1) = "Collegamenti"

            End Select

        Else
            Select Case CType(iPagina, enHomeMacchina)
                Case enHomeMacchina.Home
                    parTesto(0) = "Dati"
                    parTesto(1) = "Dati macchina"

                Case enHomeMacchina.NormeApplicate
                    parTesto(0) = "Norme applicate"
                    parTesto(1) = "Norme applicate"

                Case enHomeMacchina.FascicoloTecnico
                    parTesto(0) = "Fascicolo tecnico"
                    parTesto(1) = "Fascicolo tecnico"

                Case enHomeMacchina.Documentazione
                    parTesto(0) = "Documentazione"
                    parTesto(1) = "Documentazione"

                Case enHomeMacchina.Manutenzione
                    parTesto(0) = "Manutenzione"
                    parTesto(1) = "Manutenzione"

                Case enHomeMacchina.StatoAvanzamento
                    parTesto(0) = "Stato"
                    parTesto(1) = "Stato avanzamento"

                Case enHomeMacchina.LinkEsterni
                    parTesto(0) = "Link"
                    parTesto(1) = "Collegamenti"

            End Select

        End If

        'Aggiorna il testo
        parOggetti = New DHtmlElement(1) {FavouriteNodes("title"), FavouriteNodes("h2")}

        ' Only a first child that is a text node is rewritten; otherwise the element keeps its
        ' template text.
        For Each oElement As DHtmlElement In parOggetti
            If Not oElement.Nodes(0) Is Nothing Then
                If TypeOf oElement.Nodes(0) Is DHtmlText Then
                    Dim oText As DHtmlText

                    oText = CType(oElement.Nodes(0), DHtmlText)
                    If oElement.Name = "title" Then
                        oText.Text = parTesto(0)

                    ElseIf oElement.Name = "h2" Then
                        oText.Text = parTesto(1)

                    End If

                End If

            End If

        Next

    End Function

    ''' <summary>
    ''' Genera il contenuto della pagina richiesta
    ''' </summary>
    ''' <param name="sb">StringBuilder contenente l'HTML</param>
    ''' <param name="iPagina">Pagina da aprire</param>
    ''' <returns></returns>
    ''' <remarks>Estendere o modificare qui le pagine</remarks>
    Private Function priGeneraHTMLPagina(ByVal sb As System.Text.StringBuilder, ByVal iPagina As enHomeMenu, ByVal ParamArray sPara() As String) As Boolean
        ' Appends the body of a general home page to sb. GoToPage has already written the h1 and
        ' h2, and sPara carries the query text of a menu.cem link. The Case Else placeholder
        ' covers page numbers with no content.
        Dim boResult As Boolean

        boResult = False

        'Genera l'HTML della pagina in base alla richiesta
        Select Case iPagina

            Case enHomeMenu.Home
                If String.IsNullOrEmpty(My.User.Name) = False Then
                    sb.AppendFormat("<h3>{0}</h3>", BaseApp.GetStringFormat("Benvenuto in {0}, {1}!", BaseApp.Current.PublicName, My.User.Name))

                Else
                    sb.AppendFormat("<h3>{0}</h3>", BaseApp.GetStringFormat("Benvenuto in {0}!", BaseApp.Current.PublicName))

                End If


                ' Sets the warning flag from the running OS version. 5.0 always sets it, 5.1 sets
                ' it when the build is below 2600, and 6.0 when the build is below 6001. For
                ' example 5.1.2195 shows the warning, while 6.0.6001 or any 6.1 does not.
                Dim boUseUp2Date As Boolean = False
                Select Case Environment.OSVersion.Version.Major
                    Case 5
                        If Environment.OSVersion.Version.Minor = 0 Then
                            boUseUp2Date = True
                        ElseIf Environment.OSVersion.Version.Minor = 1 Then
                            If Environment.OSVersion.Version.Build < 2600 Then boUseUp2Date = True
                        End If
                    Case 6
                        If Environment.OSVersion.Version.Minor = 0 Then
                            If Environment.OSVersion.Version.Build < 6001 Then boUseUp2Date = True
                        End If
                End Select

                sb.Append("<img src=""img/cloud.png"" width=""512"" height=""327"" alt=""Cloud"" />")
                If boUseUp2Date Then
                    sb.AppendFormat("<p><b>Attenzione!</b>La tua versione di Windows (<i>{0}</i>) dalla prossima versione <b>NON</b> sarà più supportata. ", Environment.OSVersion.VersionString)
                    sb.AppendLine("Per poter installare i prossimi aggiornamenti occorre una delle seguenti versioni di Windows:</p>")
                    sb.AppendLine("<ul><li>Windows XP Service Pack 3 (32 bit)</li>")
                    sb.AppendLine("<li>Windows Vista Service Pack 1 o superiore (32/64 bit)</li>")
                    sb.AppendLine("<li>Windows 7 (32/64 bit)</li>")
                    sb.AppendLine("<li>Windows Server 2003/2008 (32/64 bit)</li></ul>")
                End If

            Case enHomeMenu.MacchineRecenti
                ' Shows 10 rows unless the link passes a number. A 0 means no limit, so "Tutte"
                ' lists every machine.
                Dim iTop As Integer = 10

                If sPara.Length > 0 Then
                    If IsNumeric(sPara(0)) Then iTop = CType(sPara(0), Integer)
                End If
                If iTop <> 0 Then
                    sb.AppendFormat("<h3>Ultime {0} macchine modificate</h3>", iTop)
                Else
                    sb.Append("<h3>Macchine modificate</h3>")
                End If

                ' The three links pass "10", 20 and "0" as the row limit that is read back above.
                sb.AppendFormat("<p><a href=""{0}"">Ultime 10</a> - ", CreateURL(iPagina, "10"))
                ' The integer constant is converted to the string "20" for the ParamArray.
                sb.AppendFormat("<a href=""{0}"">Ultime 20</a> - ", CreateURL(iPagina, RESULTS_PER_PAGE))
                sb.AppendFormat("<a href=""{0}"">Tutte</a></p>", CreateURL(iPagina, "0"))

                Dim oData As IDataObject(Of DataSet)
                Dim oCommand As DataObjectCommand

                oData = factory.Create("Macchina")
                ' Reloads the machine list and its statistics into ds on every visit, so the list
                ' is current.
                oCommand = New DataObjectCommand("SyncMacchine", Nothing, "Macchina", "Statistiche")
                oData.Fill(ds, oCommand)

                ' Newest change first, with creation date breaking ties. Only statistics rows for
                ' the Macchina table are listed.
                ds.Statistiche.DefaultView.Sort = "dtModifica DESC, dtCreazione DESC"
                ds.Statistiche.DefaultView.RowFilter = " Tabella = 'Macchina' "
                Dim oView As DataView = ds.Statistiche.DefaultView
                If oView.Count > 0 Then
                    Dim iPos As Integer
                    Dim oDRW As DataRowView
                    Dim oStats As cemfuDataSet.StatisticheRow

                    iPos = 1
                    sb.Append("<table><tbody>")
                    For Each oDRW In oView
                        oStats = CType(oDRW.Row, cemfuDataSet.StatisticheRow)
                        sb.Append("<tr>")
                        sb.AppendFormat("<td style=""width: 32px;"">{0}</td>", iPos)
                        ' The name and model cells appear only when the statistics row has a
                        ' related machine. The date cell appears only when dtModifica is set, so
                        ' rows can have fewer cells.
                        If oStats.GetMacchinaRows.Length > 0 AndAlso Not oStats.GetMacchinaRows(0) Is Nothing Then
                            sb.AppendFormat("<td style=""width: 60%;"">{0}</td>", oStats.GetMacchinaRows(0).CI)
                            sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", oStats.GetMacchinaRows(0).Tipo)
                        End If
                        If oStats.IsdtModificaNull = False Then
                            sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", oStats.dtModifica)
                        End If
                        sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", CreateURL("Macchina", oStats.GUID, enTipoFinestraLink.Home), "Home")
                        sb.Append("</tr>")

                        iPos = iPos + 1
                        ' iPos is the number of the next row. With iTop 10, the loop stops after
                        ' the 10th row because iPos becomes 11; with iTop 0 it never stops early.
                        If iTop > 0 And iPos > iTop Then Exit For
                    Next
                    sb.Append("</tbody></table>")
                Else
                    sb.Append("<p>Nessuna macchina presente.</p>")
                End If

            ' Same layout as the recent list, but sorted oldest change first and limited to
            ' machines whose Stato is set and is not "TER".
            Case enHomeMenu.MacchineDaTerminare
                Dim iTop As Integer = 10

                If sPara.Length > 0 Then
                    If IsNumeric(sPara(0)) Then iTop = CType(sPara(0), Integer)
                End If
                If iTop <> 0 Then
                    sb.AppendFormat("<h3>Prime {0} macchine da terminare</h3>", iTop)
                Else
                    sb.Append("<h3>Tutte le macchine da terminare</h3>")
                End If

                sb.AppendFormat("<p><a href=""{0}"">Prime 10</a> - ", CreateURL(iPagina, "10"))
                sb.AppendFormat("<a href=""{0}"">Prime 20</a> - ", CreateURL(iPagina, RESULTS_PER_PAGE))
                sb.AppendFormat("<a href=""{0}"">Tutte</a></p>", CreateURL(iPagina, "0"))

                Dim oData As IDataObject(Of DataSet)
                Dim oCommand As DataObjectCommand

                oData = factory.Create("Macchina")
                oCommand = New DataObjectCommand("SyncMacchine", Nothing, "Macchina", "Statistiche")
                oData.Fill(ds, oCommand)

                ' Ascending order puts the machines untouched for longest at the top.
                ds.Statistiche.DefaultView.Sort = "dtModifica ASC, dtCreazione ASC"
                ds.Statistiche.DefaultView.RowFilter = " Tabella = 'Macchina' "
                Dim oView As DataView = ds.Statistiche.DefaultView
                ' This count includes every machine, finished ones too. When all machines are
                ' "TER", the result is an empty table rather than the "Nessuna macchina" message.
                If oView.Count > 0 Then
                    Dim iPos As Integer
                    Dim oDRW As DataRowView
                    Dim oStats As cemfuDataSet.StatisticheRow

                    iPos = 1
                    sb.Append("<table><tbody>")
                    For Each oDRW In oView
                        oStats = CType(oDRW.Row, cemfuDataSet.StatisticheRow)

                        ' Machines with no related row, a null Stato or Stato "TER" are skipped.
                        ' Skipped rows do not advance iPos, so iTop limits rows written, not rows
                        ' scanned.
                        If oStats.GetMacchinaRows.Length > 0 AndAlso _
                            Not oStats.GetMacchinaRows(0) Is Nothing AndAlso _
                            Not oStats.GetMacchinaRows(0).IsStatoNull AndAlso oStats.GetMacchinaRows(0).Stato <> "TER" Then
                            sb.Append("<tr>")
                            sb.AppendFormat("<td style=""width: 32px;"">{0}</td>", iPos)
                            sb.AppendFormat("<td style=""width: 60%;"">{0}</td>", oStats.GetMacchinaRows(0).CI)
                            sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", oStats.GetMacchinaRows(0).Tipo)
                            If oStats.IsdtModificaNull = False Then
                                sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", oStats.dtModifica)
                            End If
                            sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", CreateURL("Macchina", oStats.GUID, enTipoFinestraLink.Home), "Home")
                            sb.Append("</tr>")

                            iPos = iPos + 1
                        End If

                        If iTop > 0 And iPos > iTop Then Exit For
                    Next
                    sb.Append("</tbody></table>")
                Else
                    sb.Append("<p>Nessuna macchina presente.</p>")
                End If

            Case enHomeMenu.Normativa
                sb.Append("<h3>Norme presenti</h3>")

                Dim oData As IDataObject(Of DataSet)
                Dim oCommand As DataObjectCommand

                oData = factory.Create("Norma")
                ' Reloads the norms on every visit before listing them.
                oCommand = New DataObjectCommand("SyncNorme", Nothing, "Norma", "Statistiche")
                oData.Fill(ds, oCommand)

                ' The count covers check lists too, which the select below leaves out. With only
                ' 'CKL' rows the table is written empty.
                If ds.Norma.Rows.Count > 0 Then
                    Dim parNorma() As cemfuDataSet.NormaRow
                    Dim oNorma As cemfuDataSet.NormaRow

                    sb.Append("<table><tbody>")
                    ' Lists every norm except check lists, sorted by CI, each with a link that
                    ' opens it as a document.
                    parNorma = CType(ds.Norma.Select(" Tipo <> 'CKL' ", " CI ASC "), cemfuDataSet.NormaRow())
                    For Each oNorma In parNorma
                        sb.Append("<tr>")
                        If Not oNorma.IsCINull Then
                            sb.AppendFormat("<td style=""width: 30%;"">{0}</td>", oNorma.CI)
                        End If
                        If Not oNorma.IsAreaNull Then
                            sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", oNorma.Area)
                        End If
                        If Not oNorma.IsDSNull Then
                            sb.AppendFormat("<td style=""width: 50%;"">{0}</td>", oNorma.DS)
                        End If
                        sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", CreateURL("Norma", oNorma.GUID, enTipoFinestraLink.Documento), "Apri")
                        sb.Append("</tr>")

                    Next
                    sb.Append("</tbody></table>")
                Else
                    sb.Append("<p>Nessuna norma presente.</p>")

                End If

            Case enHomeMenu.Amministrazione
                sb.Append("<h3>Operazioni di amministrazione</h3>")
                sb.Append("<p>")

                ' Norme, check list and utenti links open management windows, which Navigate
                ' handles. The other three links open documents with an empty GUID.
                sb.AppendFormat("<p><a href=""{0}""> - Gestione norme</a>", CreateURL("Norma", Guid.Empty, enTipoFinestraLink.Gestione))
                sb.AppendLine("<br>")
                sb.AppendFormat("<p><a href=""{0}""> - Gestione check list</a>", CreateURL("CheckList", Guid.Empty, enTipoFinestraLink.Gestione))
                sb.AppendLine("<br>")
                sb.AppendFormat("<a href=""{0}""> - Gestione pericoli</a>", CreateURL("norPericolo", Guid.Empty, enTipoFinestraLink.Documento))
                sb.AppendLine("<br>")
                sb.AppendFormat("<a href=""{0}""> - Gestione segnaletica</a>", CreateURL("norCartello", Guid.Empty, enTipoFinestraLink.Documento))
                sb.AppendLine("<br>")
                sb.AppendFormat("<a href=""{0}""> - Gestione sezioni</a>", CreateURL("FascicoloTecnico", Guid.Empty, enTipoFinestraLink.Documento))
                sb.AppendLine("<br>")
                sb.AppendFormat("<a href=""{0}""> - Gestione utenti</a>", CreateURL("Utente", Guid.Empty, enTipoFinestraLink.Gestione))
                sb.AppendLine("<br>")
                sb.Append("</p>")

            Case enHomeMenu.News
                ' The news page has three states: HTML already fetched, a failed fetch waiting to
                ' be reported, or a loading placeholder shown while the fetch runs.
                If sLoadedNews <> String.Empty Then
                    sb.Append(sLoadedNews)

                ElseIf exLoadedNews IsNot Nothing Then
                    ' Recupero fallito: l'errore va alla pagina, la visita successiva riprova
                    Dim ex As Exception = exLoadedNews
                    ' Clearing the exception here means the error page is shown once. The failed
                    ' thread has already cleared thrBackgroundNews, so the next visit starts a new
                    ' fetch.
                    exLoadedNews = Nothing
                    ' Raised into GoToPage, whose catch blocks write the error page into the
                    ' content node.
                    Throw ex

                Else
                    sb.Append("<h3>Caricamento in corso...</h3>")
                    sb.Append("<p>Attendi mentre il sistema carica le news da Internet</p>")
                    ' At most one fetch thread runs at a time. A background thread does not keep
                    ' the process alive at exit.
                    If thrBackgroundNews Is Nothing Then
                        thrBackgroundNews = New Thread(AddressOf priGeneraHTMLNews)
                        thrBackgroundNews.IsBackground = True
                        thrBackgroundNews.Name = "BackgroundNews"
                        thrBackgroundNews.Start()

                    End If

                End If

            ' A fixed page of external links with descriptions; it reads no data and takes no
            ' parameters.
            Case enHomeMenu.LinkEsterni
                sb.Append("<h3>Collegamenti esterni</h3>")

                sb.AppendLine("<a href=""http://www.portale-sicurezza.example"">")
                sb.AppendLine("<b>www.portale-sicurezza.example</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>Safety & Environmental</i>")
                sb.AppendLine("<p>Il sito vetrina della nostra azienda ma anche un portale di contenuti in ambito di sicurezza e ambiente. ")
                sb.AppendLine("Numerosi documenti sono inseriti costantemente e resi scaricabili agli utenti.</p>")

                sb.AppendLine("<a href=""http://www.sito-tematico.example"">")
                sb.AppendLine("<b>www.sito-tematico.example</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>New Approach</i>")
                sb.AppendLine("<p>Sito tematico sulla marcatura CE che mette a disposizione servizi di approfondimento della problematica ")
                sb.AppendLine("legata alla marcatura CE e si rivolge a tutti coloro che vogliono insieme a noi scambiare le proprie conoscenze ")
                sb.AppendLine("sul tema legato alla sicurezza dei prodotti CE. Nel sito sono presenti aree di download dei nostri prodotti riservati agli utenti.</p>")

                sb.AppendLine("<a href=""http://www.supporto-software.example"">")
                sb.AppendLine("<b>www.supporto-software.example</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>Software support</i>")
                sb.AppendLine("<p>Sito tematico sul software da cui è possibile scaricare aggiornamenti continui del programma e inerenti alla normativa vigente.</p>")

                sb.AppendLine("<a href=""http://www.eur-lex.europa.eu"">")
                sb.AppendLine("<b>www.eur-lex.europa.eu</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>EUR-Lex</i>")
                sb.AppendLine("<p>EUR-Lex offre un accesso gratuito al diritto dell'Unione europea e ad altri documenti dell'UE considerati di dominio pubblico. Sul sito è possibile leggere informazioni sul diritto, sulle procedure legislative e sulle istituzioni dell'UE. Si può accedere ad una selezione di nuovi documenti a partire dalla pagina iniziale o percorrere le cartelle tematiche.</p>")

                sb.AppendLine("<a href=""http://www.newapproach.org"">")
                sb.AppendLine("<b>www.newapproach.org</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>New Approach</i>")
                sb.AppendLine("<p>The New Approach and European standardisation have contributed significantly to the development of the Single Market. The success of the European standardisation system, in removing technical barriers to trade, has played a vital role in ensuring the free movement of goods between Member States.</p>")

                sb.AppendLine("<a href=""http://www.cen.eu"">")
                sb.AppendLine("<b>www.cen.eu</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>European Committee for Standardisation</i>")
                sb.AppendLine("<p>CEN is a business facilitator in Europe, removing trade barriers for European industry and consumers. Its mission is to foster the European economy in global trading, the welfare of European citizens and the environment. Through its services it provides a platform for the development of European Standards and other technical specifications.</p>")

                sb.AppendLine("<a href=""http://www.cenelec.eu"">")
                sb.AppendLine("<b>www.cenelec.eu</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>European Committee for Electrotechnical Standardisation</i>")
                sb.AppendLine("<p>CENELEC prepare voluntary electrotechnical standards that help develop the Single European Market/European Economic Area for electrical and electronic goods and services removing barriers to trade, creating new markets and cutting compliance costs.</p>")

                sb.AppendLine("<a href=""http://www.etsi.org"">")
                sb.AppendLine("<b>www.etsi.org</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>European Telecommunications Standards Institute</i>")
                sb.AppendLine("<p>ETSI produces globally-applicable standards for Information and Communications Technologies (ICT), including fixed, mobile, radio, converged, broadcast and internet technologies.</p>")

                sb.AppendLine("<a href=""http://www.ec.europa.eu/enterprise/newapproach/nando"">")
                sb.AppendLine("<b>www.ec.europa.eu/enterprise/newapproach/nando</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>Nando Information System - New Approach Notified and Designated Organisations</i>")
                sb.AppendLine("<p>Notification is an act where by a Member State informs the Commission and the other Member States that a body, which fulfils the relevant requirements, has been designated to carry out conformity assessment according to a directive. Notification of Notified Bodies and their withdrawal are the responsibility of the notifying Member State.</p>")

                sb.AppendLine("<a href=""http://www.iso.org"">")
                sb.AppendLine("<b>www.iso.org</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>International Organization for Standardization</i>")
                sb.AppendLine("<p>ISO, <b>International Organization for Standardization</b>, is the world's largest developer and publisher of International Standards.</p>")
                sb.AppendLine("<p>ISO is a network of the national standards institutes of 163 countries, one member per country, with a Central Secretariat in Geneva, Switzerland, that coordinates the system.</p>")
                sb.AppendLine("<p>ISO is a non-governmental organization that forms a bridge between the public and private sectors. On the one hand, many of its member institutes are part of the governmental structure of their countries, or are mandated by their government. On the other hand, other members have their roots uniquely in the private sector, having been set up by national partnerships of industry associations.</p>")
                sb.AppendLine("<p>Therefore, ISO enables a consensus to be reached on solutions that meet both the requirements of business and the broader needs of society.</p>")

                sb.AppendLine("<a href=""http://www.iec.ch"">")
                sb.AppendLine("<b>www.iec.ch</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>International Electrotechnical Commission</i>")
                sb.AppendLine("<p>The IEC, <b>International Electrotechnical Commission</b>, is the leading global organization that publishes consensus-based International Standards and manages conformity assessment systems for electric and electronic products, systems and services, collectively known as electrotechnology.</p>")
                sb.AppendLine("<p>IEC publications serve as a basis for national standardization and as references when drafting international tenders and contracts.</p>")
                sb.AppendLine("<p>The International Electrotechnical Commission (IEC) members come from all around the world. While each member is different, they do have one thing in common: all of them represent the entire range of electrotechnical interests in their country, companies and businesses, industry associations, educational bodies, governmental and regulatory bodies, for example. All stakeholders are brought together through the country's member National Committee.</p>")

            Case Else
                sb.Append("<h3>Pagina in costruzione</h3>")
                sb.Append("<p>Pagina in costruzione.</p>")
                sb.Append("<img src=""img/underc.gif"" width=""339"" height=""330"" alt=""In costruzione"" />")

        End Select

        'Genera la pagina HTML
        boResult = True

        'Restituisce il valore
        Return boResult

    End Function

    ''' <summary>
    ''' Runs on the background thread started by the News page. It downloads the RSS channel and
    ''' builds an index plus the full text of each item, stores the result or the error, and then
    ''' asks the window thread to redraw News.
    ''' </summary>
    Private Sub priGeneraHTMLNews()
        Dim oChannel As clRSSChannel
        Dim arlItems As ArrayList
        Dim iCount As Integer
        Dim sbPagina As StringBuilder, sIndice As String, sLink As String

        Try
            oChannel = New clRSSChannel("http://www.supporto-software.example/rssnotizie.php")
            arlItems = oChannel.GetChannelItems
            sIndice = ""
            sLink = ""
            iCount = 0

            ' Items are numbered from 1. The index links to #1, #2 and so on, and each body starts
            ' with the matching named anchor. For two items, the index holds links to #1 and #2.
            For Each oItem As clRSSItem In arlItems
                iCount = iCount + 1
                ' Title, link and description are HTML-encoded before they go into the page, so
                ' feed text shows as plain text.
                sIndice = sIndice & String.Format("<li><a href=""#{0}"">{1}</a></li>", iCount, WebUtility.HtmlEncode(oItem.Title))
                sLink = sLink & String.Format("<a name=""{0}""></a><h4>{1}</h4><p><a href=""{2}"">Vai al sito</a> - <a href=""#indice"">Indice</a></p>", iCount, WebUtility.HtmlEncode(oItem.Title), WebUtility.HtmlEncode(oItem.Link))
                sLink = sLink & String.Format("<div id=""news"">{0}</div>", WebUtility.HtmlEncode(oItem.Description))

            Next

            sbPagina = New StringBuilder(1024)
            sbPagina.Append("<a name=""indice""></a>")
            sbPagina.Append("<h3>Indice delle news</h3>")
            sbPagina.Append("<p>Fai click su una delle voci dell'indice per visualizzare la relativa notizia:</p>")
            sbPagina.AppendFormat("<ul>{0}</ul>", sIndice)
            sbPagina.Append("<p>Il servizio è offerto dal sito www.supporto-software.example. Per maggiori informazioni sulle news, fai click qui.")
            sbPagina.Append("<h3>Testo delle news</h3>")
            sbPagina.Append(sLink)

            ' The finished HTML is published only at the end, so the News page never serves a
            ' partial build.
            Me.sLoadedNews = sbPagina.ToString

        Catch ex As Exception
            Me.exLoadedNews = ex
            ' Clearing the thread reference lets the next News visit start a new fetch.
            Me.thrBackgroundNews = Nothing

        Finally
            ' La pagina si rigenera sul thread della finestra, e solo se e' ancora quella delle news
            If clThreadSafeCalls.MainForm IsNot Nothing Then clThreadSafeCalls.MainForm.BeginInvoke(New MethodInvoker(Sub() If iPaginaVista = enHomeMenu.News Then Me.GoToPage(enHomeMenu.News)))

        End Try

    End Sub

    ''' <summary>
    ''' Genera il contenuto della pagina richiesta
    ''' </summary>
    ''' <param name="sb">StringBuilder contenente l'HTML</param>
    ''' <param name="iPagina">Pagina da aprire</param>
    ''' <returns></returns>
    ''' <remarks>Estendere o modificare qui le pagine della home page della macchina</remarks>
    Private Function priGeneraHTMLPaginaMacchina(ByVal sb As System.Text.StringBuilder, ByVal iPagina As enHomeMacchina, ByVal ParamArray sPara() As String) As Boolean
        ' Appends the body of a machine home page to sb from the rows already held in ds. Only the
        ' technical file page loads its own data. LinkEsterni reuses the general page.
        Dim boResult As Boolean

        boResult = False

        'Genera l'HTML della pagina in base alla richiesta
        Select Case CType(iPagina, enHomeMacchina)

            Case enHomeMacchina.Home
                Dim oMacchina As cemfuDataSet.MacchinaRow
                Dim sRigaTemp As String

                ' The machine comes from ds, filled by SyncMacchine. If it was never loaded, the
                ' page shows "Macchina non trovata".
                oMacchina = ds.Macchina.FindByGUID(Me.GUIDMacchina)
                If Not oMacchina Is Nothing Then
                    sb.Append("<h3>Dati tecnici della macchina</h3>")

                    sb.Append("<table><tbody>")

                    ' Each field is one two-column row: label in bold, value on the right. Null
                    ' fields show an empty value, except Prodotto, whose row is left out.
                    sRigaTemp = "<tr><td style=""width: 30%""><b>{0}</b>:</td><td style=""width: 70%"">{1}</td></tr>"

                    With oMacchina
                        If Not .IsCINull Then
                            sb.AppendFormat(sRigaTemp, "Nome", .CI)
                        Else
                            sb.AppendFormat(sRigaTemp, "Nome", "")

                        End If

                        If Not .IsTipoProdottoNull Then
                            sb.AppendFormat(sRigaTemp, "Prodotto", .TipoProdotto)

                        End If

                        If Not .IsTipoNull Then
                            sb.AppendFormat(sRigaTemp, "Modello", .Tipo)
                        Else
                            sb.AppendFormat(sRigaTemp, "Modello", "")

                        End If

                        If Not .IsMatricolaNull Then
                            sb.AppendFormat(sRigaTemp, "Matricola", .Matricola)
                        Else
                            sb.AppendFormat(sRigaTemp, "Matricola", "")

                        End If

                        If Not .IsdtRevisioneNull Then
                            sb.AppendFormat(sRigaTemp, "Revisione", .dtRevisione)
                        Else
                            sb.AppendFormat(sRigaTemp, "Revisione", "")

                        End If

                        If Not .IsAnnoNull Then
                            sb.AppendFormat(sRigaTemp, "Anno di costruzione", .Anno)
                        Else
                            sb.AppendFormat(sRigaTemp, "Anno di costruzione", "")

                        End If

                        If Not .IsMarchioNull Then
                            sb.AppendFormat(sRigaTemp, "Marchio", .Marchio)
                        Else
                            sb.AppendFormat(sRigaTemp, "Marchio", "")

                        End If

                        If Not .IsUsoNull Then
                            sb.AppendFormat(sRigaTemp, "Uso previsto", .Uso)
                        Else
                            sb.AppendFormat(sRigaTemp, "Uso previsto", "")

                        End If

                        If Not .IsDSNull Then
                            sb.AppendFormat(sRigaTemp, "Descrizione", .DS)
                        Else
                            sb.AppendFormat(sRigaTemp, "Descrizione", "")

                        End If

                        If Not .IsGUIDDirettivaNull Then
                            ' A directive GUID equal to the application's GUID for "98/37/CE"
                            ' shows that name. Any other non-null GUID shows "2006/42/CE", and a
                            ' null one shows no row.
                            Select Case .GUIDDirettiva
                                Case BaseApp.Current.GlobalGUID("98/37/CE")
                                    sb.AppendFormat(sRigaTemp, "Direttiva", "98/37/CE")
                                Case Else
                                    sb.AppendFormat(sRigaTemp, "Direttiva", "2006/42/CE")

                            End Select

                        End If

                    End With

                    sb.Append("</tbody></table>")

                Else
                    sb.Append("<h3>Macchina non trovata</h3>")

                End If

            Case enHomeMacchina.NormeApplicate
                Dim oMacchina As cemfuDataSet.MacchinaRow
                Dim sLinkSeleziona As String
                Dim parMACNOR() As cemfuDataSet.relMacchinaNormaRow, oNorma As cemfuDataSet.NormaRow

                oMacchina = ds.Macchina.FindByGUID(Me.GUIDMacchina)
                If Not oMacchina Is Nothing Then
                    'Determina il link alla form per selezionare le norme
                    'NB: La form che chiama e' toolNorme
                    sLinkSeleziona = String.Format("<a href=""{0}"">Seleziona norme...</a>", CreateURL("frmtoolnorme", Me.GUIDMacchina, enTipoFinestraLink.NonApplicabile))

                    sb.AppendFormat("<h3>Norme applicate per la macchina {0}</h3>", oMacchina.CI)
                    sb.Append("<p>" & sLinkSeleziona & "</p>")
                    ' The norms applied to the machine come from the relation rows. A relation
                    ' whose norm row is not in ds is skipped.
                    parMACNOR = oMacchina.GetrelMacchinaNormaRows
                    If Not parMACNOR Is Nothing AndAlso parMACNOR.Length > 0 Then
                        sb.Append("<table><tbody>")
                        For Each oRelMN As cemfuDataSet.relMacchinaNormaRow In parMACNOR
                            oNorma = oRelMN.NormaRow
                            If Not oNorma Is Nothing Then
                                sb.Append("<tr>")
                                If Not oNorma.IsCINull Then
                                    sb.AppendFormat("<td style=""width: 30%;"">{0}</td>", oNorma.CI)
                                End If
                                If Not oNorma.IsAreaNull Then
                                    sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", oNorma.Area)
                                End If
                                If Not oNorma.IsDSNull Then
                                    sb.AppendFormat("<td style=""width: 50%;"">{0}</td>", oNorma.DS)
                                End If
                                sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", CreateURL("Norma", oNorma.GUID, enTipoFinestraLink.Documento), "Apri")
                                sb.Append("</tr>")
                            End If
                        Next
                        sb.Append("</tbody></table>")
                    Else
                        sb.Append("<p>Nessuna norma selezionata. Fai click su """ & sLinkSeleziona & """ per aggiungere nuove norme.")
                    End If
                Else
                    sb.Append("<h3>Macchina non trovata</h3>")
                End If

            Case enHomeMacchina.FascicoloTecnico
                Dim oData As IDataObject(Of DataSet)
                Dim oCommand As DataObjectCommand

                sb.Append("<h3>Indice del fascicolo tecnico</h3>")
                sb.AppendFormat("<p><a href=""{0}"">Modifica</a></p>", CreateURL("FascicoloTecnico", Me.GUIDMacchina, enTipoFinestraLink.Documento))

                ' Loads the sections of this machine's technical file, with the machine and
                ' statistics tables, into ds before building the index.
                oData = factory.Create("FascicoloTecnico")
                oCommand = New DataObjectCommand("SyncFascicolo", Me.GUIDMacchina, "FascicoloTecnico", "Macchina", "Statistiche")
                oData.Fill(ds, oCommand)

                If ds.FascicoloTecnico.Rows.Count > 0 Then
                    ' Builds nested lists with a stack, one entry per open list. Each row is
                    ' compared with the top by NodoDX, and a null NodoDX counts as 0. The rows
                    ' must come in tree order, as the table returns them.
                    Dim boAdded As Boolean, oStack As New System.Collections.Generic.Stack(Of cemfuDataSet.FascicoloTecnicoRow), sItem As String
                    Dim iPrevDX As Integer, iCurrentDX As Integer
                    Dim oCurrent As cemfuDataSet.FascicoloTecnicoRow

                    boAdded = False
                    sb.Append("<p>")
                    For Each oRow As cemfuDataSet.FascicoloTecnicoRow In ds.FascicoloTecnico.Rows
                        ' The item text is the CI and the title, joined by " - ", with the
                        ' description in italics on a new line. Rows with none of these are left
                        ' out of the index.
                        sItem = ""

                        'Aggiunge il codice della sezione
                        If oRow.IsCINull = False Then
                            sItem = oRow.CI
                        End If

                        If oRow.IsTitoloNull = False Then
                            If sItem = "" Then
                                sItem = oRow.Titolo
                            ElseIf oRow.Titolo <> "" Then
                                sItem = sItem & " - " & oRow.Titolo
                            End If
                        End If

                        If oRow.IsDSNull = False AndAlso oRow.DS.Trim() <> "" Then
                            sItem = sItem & "<br><i>" & oRow.DS & "</i>"
                        End If

                        If sItem <> "" Then
                            boAdded = False
                            Do
                                If oStack.Count = 0 Then
                                    oStack.Push(oRow)
                                    sb.AppendLine("<ul>")
                                    sb.AppendFormat("<li>{0}</li>", sItem)
                                    boAdded = True
                                Else
                                    oCurrent = oStack.Peek()

                                    iPrevDX = 0
                                    iCurrentDX = 0
                                    If oCurrent.IsNodoDXNull = False Then
                                        iPrevDX = oCurrent.NodoDX

                                    End If
                                    If oRow.IsNodoDXNull = False Then
                                        iCurrentDX = oRow.NodoDX

                                    End If
                                    ' A row whose NodoDX is not below the top's is not inside it.
                                    ' The top's list is closed and the check repeats with the next
                                    ' entry down. For example, with root 10, child 5 and sibling
                                    ' 9: the child nests under the root, and the sibling closes
                                    ' the child's list and then nests under the root.
                                    If iCurrentDX >= iPrevDX Then
                                        oStack.Pop()
                                        sb.AppendLine("</ul>")
                                    Else
                                        ' A smaller NodoDX puts the row inside the top section. A
                                        ' new list opens for it, and it becomes the new top.
                                        oStack.Push(oRow)
                                        sb.AppendLine("<ul>")
                                        sb.AppendFormat("<li>{0}</li>", sItem)
                                        boAdded = True
                                    End If
                                End If
                            Loop Until boAdded = True
                        End If
                    Next
                    ' Closes one list for each section still open after the last row.
                    For Each oCurrent In oStack
                        sb.AppendLine("</ul>")
                    Next
                    sb.Append("</p>")
                Else
                    sb.Append("<p>Non è stato possibile generare l'indice del fascicolo tecnico.</p>")
                End If

            ' Fixed notices; these three pages read no data.
            Case enHomeMacchina.Documentazione
                sb.Append("<h3>Elenco documentazione installata</h3>")
                sb.Append("<p>Nessuna documentazione installata.</p>")

            Case enHomeMacchina.Manutenzione
                sb.Append("<h3>Operazioni di manutenzione</h3>")
                sb.Append("<p>Nessuna operazione di manutenzione programmata.</p>")

            Case enHomeMacchina.StatoAvanzamento
                sb.Append("<h3>Stato avanzamento della macchina</h3>")
                sb.Append("<p>Lo stato di avanzamento non è al momento disponibile.</p>")

            Case enHomeMacchina.LinkEsterni
                ' boResult from this call is overwritten just below, so this page too always
                ' reports True.
                boResult = priGeneraHTMLPagina(sb, enHomeMenu.LinkEsterni, sPara)

            Case Else
                sb.Append("<h3>Pagina in costruzione</h3>")
                sb.Append("<p>Pagina in costruzione.</p>")
                sb.Append("<img src=""img/underc.gif"" width=""339"" height=""330"" alt=""In costruzione"" />")

        End Select

        'Genera la pagina HTML
        boResult = True

        'Restituisce il valore
        Return boResult

    End Function

    ''' <summary>
    ''' Rewrites each element child of the "pages" node as a line such as "Pagine:
    ''' &lt;a&gt;1&lt;/a&gt;, 2, &lt;a&gt;3&lt;/a&gt;." for three pages when the current index is 1.
    ''' It then refreshes that node, and any error is swallowed.
    ''' </summary>
    Private Sub priGeneraElencoPagineRicerche()
        Dim oNode As DHtmlNode, oDiv As DHtmlElement
        Dim iPages As Integer, iPage As Integer
        Dim boFirst As Boolean
        Dim oNodes As DHtmlNodeCollection, sPagine As StringBuilder

        Try
            For Each oNode In FavouriteNodes("pages").Nodes
                If TypeOf oNode Is DHtmlElement Then
                    oDiv = CType(oNode, DHtmlElement)

                    oDiv.Nodes.Clear()
                    ' With no pages the div is only cleared, and the node is still refreshed.
                    iPages = Me.lisSearchPages.Count
                    If iPages > 0 Then
                        sPagine = New StringBuilder("<h5>Pagine: ")

                        boFirst = True
                        For iPage = 1 To iPages
                            If (iPage - 1) = Me.SearchPageIndex Then
                                sPagine.AppendFormat("{0}", iPage)

                            Else
                                ' Each link assigns its zero-based index to SearchPageIndex on the
                                ' page's window.external object, then returns false so the
                                ' "#inizio" href is not followed. Setting that property re-renders
                                ' the chosen page.
                                sPagine.AppendFormat("<a href=""{0}"" onclick=""window.external.SearchPageIndex = {1};return false;"">{2}</a>", "#inizio", iPage - 1, iPage)

                            End If
                            If iPage <> iPages Then
                                sPagine.Append(", ")
                            Else
                                sPagine.Append(".</h5>")
                            End If

                        Next

                        ' The HTML is parsed into nodes with the shared parser before it is added
                        ' under the div.
                        oNodes = Me.parHTML.Parse(sPagine.ToString)
                        For Each oItem As DHtmlNode In oNodes
                            oDiv.Nodes.Add(oItem)

                        Next

                    End If

                End If

            Next

            OnRefreshNode("pages")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the document GUID of a docFTASScheda row. It looks in ds first and loads the row
    ''' only when it is missing. It returns Guid.Empty when the row cannot be found or any error
    ''' occurs.
    ''' </summary>
    Private Function priGetASGUID(ByVal gGUIDScheda As System.Guid) As System.Guid
        Dim gGUID As System.Guid = System.Guid.Empty
        Dim oScheda As cemfuDataSet.docFTASSchedaRow

        Try
            oScheda = ds.docFTASScheda.FindByGUID(gGUIDScheda)
            If oScheda Is Nothing Then
                Dim oData As IDataObject(Of DataSet)
                Dim oCommand As DataObjectCommand

                oData = factory.Create("docFTASScheda")
                ' ClearBeforeFill is set to False for docFTASScheda before this one-row fill, and
                ' the row is then looked up again in ds.
                oCommand = New DataObjectCommand("GetScheda", gGUIDScheda, "docFTASScheda", "Statistiche") : oCommand.LoadParameters("docFTASScheda").ClearBeforeFill = False
                oData.Fill(ds, oCommand)

                oScheda = ds.docFTASScheda.FindByGUID(gGUIDScheda)
                If Not oScheda Is Nothing Then
                    gGUID = oScheda.GUIDP_DOC
                End If

            Else
                gGUID = oScheda.GUIDP_DOC
            End If

        Catch ex As Exception

        End Try

        ' Guid.Empty here gives the search result a docFTAS link with an empty document GUID.
        Return gGUID

    End Function

#End Region

End Class
