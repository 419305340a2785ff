Imports Jallavik.Framework
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Core
Imports Jallavik.Framework.Data
Imports Jallavik.Framework.UI

Imports Jallavik.Macchine.Datasets
Imports Jallavik.Macchine.Reports
Imports Jallavik.DataObjects.Library
Imports DOL.DHtml.DHtmlParser.Node
Imports DOL.DHtml.DHtmlParser

''' <summary>
''' Builds the HTML home screen shown in an embedded browser and keeps it up to date. It serves
''' three cases: the general home, the home of one machine when GUIDMacchina is set, and a search
''' results page fed by a search engine's events. Init loads a localized template into htmPagina,
''' and priInitNodi indexes its menu, sidebar and footer nodes in FavouriteNodes. GoToPage then
''' rebuilds the 'content' node from generated HTML, saves htmPagina to TempFile and raises
''' OnRefresh. Links use private hosts (menu.cem, help.cem, ctrl.cem, object.cem) that Navigate
''' turns back into GoToPage calls or window-opening events. Store and news content load on
''' background threads and then update the page.
''' </summary>
<Runtime.InteropServices.ComVisible(True)> _
<Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class clHomeGenerator
    Inherits absHomeGenerator

#Region " Private members "

    ''' <summary>
    ''' Creates every data object used here (Macchina, Norma, FascicoloTecnico, docFTASScheda). Each
    ''' Fill or Update on them reads from or writes into the shared ds dataset, so pages built later
    ''' see whatever the last fill loaded.
    ''' </summary>
    Private factory As New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)

    ''' <summary>
    ''' Riferimento al motore di ricerche interno.
    ''' </summary>
    ''' <remarks></remarks>
    Private cEngine As absSearchEngine = Nothing

    ''' <summary>
    ''' Parser avanzato.
    ''' </summary>
    ''' <remarks>Questo parser associa delle proprieta' ai nodi HTML, tra cui l'accesso
    ''' diretto al DOM Microsoft.
    ''' L'oggetto viene usato per manipolare la Home nel corso dell'esecuzione dell'applicazione.</remarks>
    Private WithEvents parHTML As New DHtmlGeneralParser

    ''' <summary>
    ''' Parser avanzato che fa le veci del documento Web.
    ''' </summary>
    ''' <remarks>Questo documento contiene il DOM Microsoft con cui manipolare la Home.</remarks>
    Private htmPagina As DHtmlDocument

    ''' <summary>
    ''' Serves object links in both directions. The four-argument CreateURL expands this pattern
    ''' from a dictionary, and Navigate parses an incoming object.cem URL back into the same
    ''' Finestra, Oggetto, GUID and GUIDSEL keys, so renaming a placeholder here breaks both sides.
    ''' </summary>
    Private upObjectURI As Jallavik.Framework.Core.UriTemplate.UriPattern = _
        Jallavik.Framework.Core.UriTemplate.UriPattern.Create("http://object.cem/{Finestra}?Oggetto={Oggetto}&GUID={GUID}&GUIDSEL={GUIDSEL}")

    ''' <summary>
    ''' Thread di recupero news in background, in progress.
    ''' </summary>
    ''' <remarks>Istanziato in priGeneraHTMLPagina, liberato in priGeneraHTMLNews se il recupero fallisce.</remarks>
    Private thrBackgroundNews As System.Threading.Thread = Nothing

    ''' <summary>
    ''' Errore del recupero news in background, mostrato una volta dalla pagina News.
    ''' </summary>
    ''' <remarks></remarks>
    Private exLoadedNews As Exception = Nothing

    ''' <summary>
    ''' Testo HTML delle news correttamente generato. 
    ''' Vuoto finche' non viene completato processo di recupero dati di background.
    ''' </summary>
    ''' <remarks></remarks>
    Private sLoadedNews As String = String.Empty

    ''' <summary>
    ''' Pagina vista (l'ultima chiesta a GoToPage): le news recuperate in background la rigenerano solo se e' News.
    ''' </summary>
    ''' <remarks></remarks>
    Private iPaginaVista As Integer = -1

    ''' <summary>
    ''' Resituisce True se e' gia' stato scritto l'HTML dello store.
    ''' </summary>
    ''' <remarks></remarks>
    Private boLoadedStore As Boolean = False

    ''' <summary>
    ''' Cached store HTML reused by later visits to the Store page. It holds either the notice
    ''' written when no products could be listed, or the markup produced by the background loader.
    ''' While it is empty, each Store visit generates the store again.
    ''' </summary>
    Private sLoadedStore As String = String.Empty

    ''' <summary>
    ''' htmPagina is built on the parHTML parser instance, which priGeneraElencoPagineRicerche also
    ''' uses to parse the page-list fragment.
    ''' </summary>
    Public Sub New()
        htmPagina = New DHtmlDocument(parHTML)
    End Sub

#End Region

#Region " Constants "

    ''' <summary>
    ''' Numero di risultati per pagina.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RESULTS_PER_PAGE As Integer = 20

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Zero-based: 0 is the first entry of ListSearchPages.
    ''' </summary>
    Private iSearchPageIndex As Integer = 0
    ''' <summary>
    ''' Index of the search results page on display. Besides code in this class, page script sets it
    ''' through window.external: the page-list links written by priGeneraElencoPagineRicerche assign
    ''' it in their onclick handlers, which is why the class is COM-visible.
    ''' </summary>
    Public Property SearchPageIndex() As Integer
        Get
            Return iSearchPageIndex
        End Get
        Set(ByVal value As Integer)

            ' The value is stored even when it is out of range. Only the update of the results
            ' node below is skipped; the page list and both refresh events still run.
            iSearchPageIndex = value
            ' Example: with three stored pages, the values 0, 1 and 2 replace the results, while 3
            ' or -1 leave the previous results on screen but still move the page-list highlight.
            If iSearchPageIndex >= 0 And iSearchPageIndex < ListSearchPages.Count Then

                'Svuoto la corrente lista di risultati
                FavouriteNodes("results").Nodes.Clear()

                'Aggiungo i nuovi nodi
                Dim p As New DHtmlDocument
                Dim n As Node.DHtmlNode

                ' Each stored page is an HTML string built by cEngine_eAppendResult. It is parsed
                ' into a throwaway document, and the document's top-level nodes are then attached
                ' under the results node.
                p.LoadHtml(ListSearchPages.Item(iSearchPageIndex))
                For Each n In p.Nodes
                    FavouriteNodes("results").Nodes.Add(n)
                Next
            End If

            'Genero la lista delle pagine con la risposta selezionata
            priGeneraElencoPagineRicerche()

            'Aggiorno la lista delle risposte
            OnRefreshNode("pages")
            ' Raised after the page list has been rebuilt, so listeners are told about both nodes
            ' that were just changed.
            OnRefreshNode("results")

        End Set
    End Property

    Private lisSearchPages As IList(Of String) = Nothing
    ''' <summary>
    ''' Created lazily with room for 10 pages. Each entry is the concatenated HTML of up to
    ''' RESULTS_PER_PAGE results. cEngine_eAppendResult adds to it and Reset empties it.
    ''' </summary>
    Public ReadOnly Property ListSearchPages() As IList(Of String)
        Get
            If lisSearchPages Is Nothing Then
                lisSearchPages = New List(Of String)(10)
            End If
            Return lisSearchPages
        End Get
    End Property

    ''' <summary>
    ''' Stato di inizializzazione avvenuta.
    ''' </summary>
    ''' <remarks></remarks>
    Private boInit As Boolean = False

#End Region

#Region " Public Enumeratons "

    ''' <summary>
    ''' Window kinds carried in the Finestra part of object links. Navigate maps each value to a
    ''' different open event: OnOpenWIN, OnOpenPRO, OnOpenMAN, OnOpenDOC or OnOpenHome.
    ''' </summary>
    Public Enum enTipoFinestraLink
        NonApplicabile
        Proprieta
        Gestione
        Documento
        Home
    End Enum

    ''' <summary>
    ''' Pages of the general home. The numeric value is the page number in menu.cem links. It is
    ''' also the index of the matching sidebar link, because priInitNodi points sidebar slot i at
    ''' page i.
    ''' </summary>
    Public Enum enHomeMenu
        Home
        MacchineRecenti
        MacchineDaTerminare
        Normativa
        Amministrazione
        Store
        News
        LinkEsterni
    End Enum

    ''' <summary>
    ''' Pages of a single machine's home, used instead of enHomeMenu when GUIDMacchina is not empty.
    ''' GoToPage and priAggiornaMenu read the same integer page number as a value of this enum.
    ''' </summary>
    Public Enum enHomeMacchina
        Home
        NormeApplicate
        FascicoloTecnico
        Documentazione
        Manutenzione
        StatoAvanzamento
        LinkEsterni
    End Enum

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Inizializza il generatore di Home, caricando il template.
    ''' </summary>
    ''' <remarks>Per semplicita' in questo metodo viene anche aggiornata la pagina.
    ''' Il numero della pagina viene indicato dal modulo corrente e serve a selezionare gia' da subito 
    ''' la scheda principale corretta.</remarks>
    Public Overrides Function Init(ByVal iStartupPage As Integer) As Boolean

        Dim path As String
        Dim d As String

        ' Once a load has succeeded, later calls return True without reloading. After a failure
        ' boInit stays False, so the next call tries again from the template.
        If boInit = False Then

            'Costruisco il path della home
            path = Application.StartupPath & "\Resources\WEB\"

            'Nome del documento temporaneo non e' mai cambiato
            d = String.Empty

            ' An empty GUIDMacchina selects the general home template and any other value selects
            ' the machine template. The template file name goes through BaseApp.GetString, so each
            ' language can map it to its own file, while the temporary file name stays fixed.
            If GUIDMacchina = Guid.Empty Then
                TempFile = path & "index.tmp.html"
                d = BaseApp.GetString("index.html")
            Else
                TempFile = path & "indexm.tmp.html"
                d = BaseApp.GetString("indexm.html")
            End If


            ' A failure while loading the template or indexing its nodes is caught here and turned
            ' into an error page in sbDocumentText instead of propagating to the caller.
            Try

                'Apro la copia relativa alla lingua, senza fare il merge col temporaneo
                htmPagina.Load(path & d)

                ' priInitNodi must succeed first, because GoToPage writes into the 'content' and
                ' menu nodes it registers. Passing False builds and saves the first page without
                ' raising OnRefresh and, in machine mode, without resyncing from the database.
                If priInitNodi() Then
                    'Naviga sulla pagina iniziale e carica correttamente la struttura.
                    GoToPage(iStartupPage, False)

                    'Ritorno stato di inizializzazione avvenuta
                    boInit = True
                End If

            Catch ex As Exception

                ' The error page shows the exception message, the resource folder and the stack
                ' trace. It goes into sbDocumentText, not htmPagina, so nothing is saved to
                ' TempFile on this path.
                sbDocumentText = New System.Text.StringBuilder(1024)
                If GUIDMacchina = Guid.Empty Then
                    sbDocumentText.Append("<html><head>")
                    sbDocumentText.AppendFormat("<title>{0} Home - Errore di caricamento</title>", BaseApp.Current.PublicName)
                    sbDocumentText.Append("</head><body>")
                    sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                    sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, path, ex.StackTrace)
                    sbDocumentText.Append("</body></html>")
                Else
                    sbDocumentText.Append("<html><head>")
                    sbDocumentText.Append("<title>Home Macchina - Errore di caricamento</title>")
                    sbDocumentText.Append("</head><body>")
                    sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                    sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, path, ex.StackTrace)
                    sbDocumentText.Append("</body></html>")
                End If

            End Try

        End If

        ' False means either the error page above was written or priInitNodi found no html or body
        ' element.
        Return boInit
    End Function

    ''' <summary>
    ''' Starts on page 0, which is Home in both enHomeMenu and enHomeMacchina.
    ''' </summary>
    Public Overrides Function Init() As Boolean
        Return Init(0)
    End Function

    ''' <summary>
    ''' Inizializza la pagina da lanciare al termine della ricerca.
    ''' </summary>
    ''' <param name="cExternalEngine">Motore di ricerca.</param>
    ''' <returns>Stato di inizializzazione avvenuta.</returns>
    ''' <remarks></remarks>
    Public Overrides Function Init(ByVal cExternalEngine As absSearchEngine) As Boolean

        Dim path As String
        Dim d As String

        ' Setup runs only while not yet initialized. The search template is a separate localized
        ' file with its own temporary copy.
        If boInit = False Then

            'Costruisco il path della home
            path = String.Concat(Application.StartupPath, "\Resources\WEB\")

            'Nome del documento temporaneo non e' mai cambiato
            d = String.Empty
            ' Search pages use their own temporary file name, distinct from index.tmp.html and
            ' indexm.tmp.html used by the home.
            TempFile = String.Concat(path, "search.tmp.html")

            d = BaseApp.GetString("search.html")

            'Apro la copia relativa alla lingua, senza fare il merge col temporaneo
            Try

                'Assegno il motore esterno
                cEngine = cExternalEngine

                'Aggancio gli eventi del motore
                AddHandler cEngine.eAppendResult, AddressOf cEngine_eAppendResult
                ' The engine raises these events as results arrive, as its status text changes,
                ' and when it starts or stops. The handlers update the status, results, pages and
                ' menu nodes indexed below.
                AddHandler cEngine.eChangeStatus, AddressOf cEngine_eChangeStatus
                AddHandler cEngine.eRunningChanged, AddressOf cEngine_eRunningChanged

                'Carico documento corrispondente alla scheda parametrizzata
                htmPagina.Load(String.Concat(path, d))

                ' After the generic indexing, the search template's nested layout is resolved by
                ' position. The first element inside 'content' becomes wd75, and the first element
                ' inside wd75 becomes wd75gradient. Among wd75gradient's child nodes, those with
                ' id status, results or pages are registered under that id.
                If priInitNodi() Then

                    Dim p As Node.DHtmlNode

                    For Each p In FavouriteNodes("content").Nodes
                        If TypeOf (p) Is DHtmlElement Then
                            FavouriteNodes("wd75") = p
                            Exit For
                        End If
                    Next

                    For Each p In FavouriteNodes("wd75").Nodes
                        If TypeOf (p) Is DHtmlElement Then
                            FavouriteNodes("wd75gradient") = p
                            Exit For
                        End If
                    Next

                    For Each p In FavouriteNodes("wd75gradient").Nodes
                        If TypeOf (p) Is DHtmlElement Then
                            Dim e As DHtmlElement
                            Dim a As String
                            e = p
                            If e.Attributes.HasAttribute("id") Then
                                a = e.Attributes("id").Value
                                ' Other ids are ignored. SearchPageIndex and the engine handlers
                                ' therefore only find these three nodes when they sit directly
                                ' inside wd75gradient.
                                If a = "status" Or a = "results" Or a = "pages" Then
                                    FavouriteNodes(a) = e
                                End If
                            End If
                        End If
                    Next

                    Dim pT As DHtmlText
                    ' Both the document title and the sidebar heading show the localized word for
                    ' searching followed by the searched text in single quotes. Only an element
                    ' whose first child is a text node is rewritten.
                    Dim dEl() As DHtmlElement = _
                        {FavouriteNodes("title"), FavouriteNodes("h2")}

                    For Each el As DHtmlElement In dEl
                        If el.Nodes(0) IsNot Nothing AndAlso _
                            TypeOf (el.Nodes(0)) Is DHtmlText Then

                            pT = el.Nodes(0)

                            If el.Name = "title" Then
                                pT.Text = _
                                    String.Concat(BaseApp.GetString("Cerca"), " '", cEngine.SearchedText, "' ")

                            ElseIf el.Name = "h2" Then
                                pT.Text = _
                                    String.Concat(BaseApp.GetString("Cerca"), " '", cEngine.SearchedText, "' ")
                            End If
                        End If
                    Next

                    'Stato inizializzato
                    boInit = True
                End If

            Catch ex As Exception

                ' Same error page as the other Init overload. boInit stays False, so the Finally
                ' block below neither saves nor raises OnRefresh.
                sbDocumentText = New System.Text.StringBuilder(1024)
                If GUIDMacchina = Guid.Empty Then
                    sbDocumentText.Append("<html><head>")
                    sbDocumentText.AppendFormat("<title>{0} Home - Errore di caricamento</title>", BaseApp.Current.PublicName)
                    sbDocumentText.Append("</head><body>")
                    sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                    sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, path, ex.StackTrace)
                    sbDocumentText.Append("</body></html>")
                Else
                    sbDocumentText.Append("<html><head>")
                    sbDocumentText.Append("<title>Home Macchina - Errore di caricamento</title>")
                    sbDocumentText.Append("</head><body>")
                    sbDocumentText.Append("Impossibile mostrare la home.<br><br>")
                    sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, path, ex.StackTrace)
                    sbDocumentText.Append("</body></html>")
                End If

            Finally
                ' Saving and OnRefresh(0) happen only after success. No GoToPage call builds
                ' content here, so the saved file is the template with the indexed edits and the
                ' heading texts.
                If boInit Then
                    'Emetto il nuovo file temporaneo
                    htmPagina.Save(TempFile)

                    'Se sono qui, non ha generato eccezioni, quindi lancio evento
                    OnRefresh(0)
                End If
            End Try

        End If

        Return boInit
    End Function

    ''' <summary>
    ''' Sincronizza le macchine (e la macchina corrente, se presente) col database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function SyncMacchine() As Boolean

        ' Returns False on any exception, and the exception is swallowed without a report.
        ' GoToPage ignores the result and builds the page from whatever ds already holds.
        Dim b As Boolean = False
        Dim cmd As DataObjectCommand
        Dim qObj As IDataObject(Of DataSet)
        Dim cmdNorme As DataObjectCommand
        Dim qObjNorme As IDataObject(Of DataSet)

        Try
            qObj = factory.Create("Macchina")
            cmd = Nothing

            ' On the general home, all machines are loaded with their norm relations and
            ' statistics. On a machine home, only GUIDMacchina's machine is loaded, with its
            ' technical file and report header tables, and every norm is filled as well;
            ' NormeApplicate later reads those norms through rowR.NormaRow.
            If GUIDMacchina = Guid.Empty Then
                cmd = New DataObjectCommand("GetMacchine", Nothing, _
                    "Macchina", "relMacchinaNorma", "Statistiche")
            Else
                cmd = New DataObjectCommand("GetMacchine", GUIDMacchina, _
                    "Macchina", "relMacchinaNorma", "FascicoloTecnico", "ReportHeaderViewer", "Statistiche")

                'Sincronizzo anche le norme
                qObjNorme = factory.Create("Norma")
                cmdNorme = New DataObjectCommand("SyncNorme", Nothing, "Norma", "Statistiche")
                ' Norms are filled before the machine command runs, so a failure here also skips
                ' the machine fill.
                qObjNorme.Fill(ds, cmdNorme)
            End If

            qObj.Fill(ds, cmd)
            b = True

        Catch ex As Exception
        End Try

        Return b
    End Function

    ''' <summary>
    ''' Salva le modifiche alle macchine nel database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function UpdateMacchine() As Boolean

        ' Writes the Macchina, relMacchinaNorma and Statistiche changes in ds back to the
        ' database. Unlike SyncMacchine, a failure is reported to the user through EventMan before
        ' False is returned.
        Dim b As Boolean = False
        Dim cmd As DataObjectCommand
        Dim qObj As IDataObject(Of DataSet)

        Try
            qObj = factory.Create("Macchina")
            cmd = Nothing

            ' The GUID only narrows the command to one machine. The list of tables is the same in
            ' both modes.
            If GUIDMacchina = Guid.Empty Then
                cmd = New DataObjectCommand("UpdateMacchine", Nothing, _
                    "Macchina", "relMacchinaNorma", "Statistiche")
            Else
                cmd = New DataObjectCommand("UpdateMacchine", GUIDMacchina, _
                    "Macchina", "relMacchinaNorma", "Statistiche")
            End If

            qObj.Update(ds, cmd)
            b = True

        Catch ex As Exception
            BaseApp.Current.EventMan.Generate(ex)
            BaseApp.Current.EventMan.Display()
        End Try

        Return b
    End Function


    ''' <summary>
    ''' Referenzia i nodi dell'HTML alla memoria per un accesso rapido.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Questo metodo "matcha" i nodi nella collection "nFavouriteNodes", permettendo un accesso
    ''' rapido ai nodi e alle loro proprieta'. Verificare sempre che il valore di ritorno sia True.</remarks>
    Private Function priInitNodi() As Boolean

        ' Fills FavouriteNodes with direct references into htmPagina, so later edits made through
        ' these keys change the document that GoToPage saves. Returns True once html and body are
        ' found, even when mainmenu, sidebar or footer are absent.
        Dim colN As DHtmlNodeCollection = Nothing
        Dim nD As DHtmlElement = Nothing

        priInitNodi = False

        'Ottenimento nodi Head,Titolo,Body
        colN = htmPagina.Nodes.FindByName("html")
        If colN IsNot Nothing AndAlso TypeOf colN(0) Is DHtmlElement Then
            nD = colN(0)
            ' Only the first head and its first title are used. The two Exit For statements stop
            ' both loops after one pass.
            For Each n As DHtmlElement In nD.Nodes.FindByName("head")
                For Each nt As DHtmlElement In n.Nodes.FindByName("title")
                    FavouriteNodes("title") = nt
                    Exit For
                Next
                Exit For
            Next
            colN = nD.Nodes.FindByName("body")
            If colN IsNot Nothing AndAlso TypeOf colN(0) Is DHtmlElement Then
                'Body
                nD = colN(0)
                'Div principali
                colN = nD.Nodes.FindByName("div")
                ' Each div returned here is keyed by the lowercased value of its first attribute,
                ' whatever that attribute's name is; for example, <div id="Content"> becomes
                ' 'content'. Inside the 'page' div the same is done one level deeper, so the
                ' content divs get keys too.
                For Each n As DHtmlNode In colN
                    If TypeOf n Is DHtmlElement Then
                        Dim e As DHtmlElement
                        Dim sId As String
                        e = n
                        If e.Attributes.Count > 0 Then
                            sId = e.Attributes(0).Value.ToLowerInvariant
                            FavouriteNodes(sId) = e
                            'Aggiungo elementi interni
                            If sId = "page" Then
                                'Se e' il nodo delle pagine, aggiungo anche i nodi di contenuto 
                                'per velocizzare il caricamento successivo
                                colN = e.Nodes.FindByName("div")
                                ' colN is reassigned here, but For Each evaluated the outer
                                ' collection once, so the loop over the body divs continues
                                ' unaffected.
                                For Each n2 As DHtmlNode In colN
                                    If TypeOf n2 Is DHtmlElement Then
                                        Dim e2 As DHtmlElement
                                        Dim sId2 As String
                                        e2 = n2
                                        If e2.Attributes.Count > 0 Then
                                            sId2 = e2.Attributes(0).Value.ToLowerInvariant
                                            FavouriteNodes(sId2) = e2
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

                'UL, Mainmenu
                If nFavouriteNodes.ContainsKey("mainmenu") Then
                    ' Each element child of the first ul gets a numbered slot i. For an li,
                    ' 'class{i}top' points at its first anchor and '{i}top' at the li itself. An
                    ' li without an anchor gets no slot and does not advance i. A non-li element
                    ' points both keys at itself.
                    nD = FavouriteNodes("mainmenu")
                    colN = nD.Nodes.FindByName("ul")
                    If colN IsNot Nothing AndAlso TypeOf colN(0) Is DHtmlElement Then
                        nD = colN(0)
                        'Elementi li
                        Dim i As Integer = 0
                        For Each n As DHtmlNode In nD.Nodes
                            If TypeOf n Is DHtmlElement Then
                                Dim eP As DHtmlElement
                                Dim eC As DHtmlElement
                                eP = n
                                eC = eP
                                'Cerco A nella collection altrimenti aggiungo una ref al parent
                                If eP.Name = "li" Then
                                    'Ci sta l'ancora dentro
                                    colN = eP.Nodes.FindByName("a")
                                    If colN.Count > 0 Then
                                        eC = colN(0)
                                    Else
                                        eC = Nothing
                                    End If
                                End If
                                If eC IsNot Nothing Then
                                    ' priAggiornaMenu later assigns Attributes("class").Value on
                                    ' these nodes, so an empty class attribute is added wherever
                                    ' one is missing.
                                    If Not eC.Attributes.HasAttribute("class") Then
                                        'Aggiungo attributo classe vuoto
                                        Dim a As New DHtmlAttribute
                                        a.Name = "class"
                                        a.Value = String.Empty
                                        eC.Attributes.Add(a)
                                    End If

                                    'Creo i link
                                    FavouriteNodes(String.Concat("class", i, "top")) = eC
                                    FavouriteNodes(String.Concat(i, "top")) = eP
                                    'Aggiorno il contatore
                                    i += 1
                                End If
                            End If
                        Next
                    End If
                End If

                'UL, Sidebar
                If nFavouriteNodes.ContainsKey("sidebar") Then
                    ' A version line in italics is appended to the freshly loaded sidebar. Because
                    ' each Init loads the template again, this happens once per loaded document.
                    nD = FavouriteNodes("sidebar")

                    Dim qD As DHtmlNodeCollection

                    'Ritorno a inserire versione aggiornata
                    Dim sVer As String
                    sVer = String.Concat("<i>", BaseApp.GetString("Versione"), ": ", Application.ProductVersion, "</i>")
                    qD = FastParser(sVer)
                    For Each n As DHtmlNode In qD
                        nD.Nodes.Add(n)
                    Next

                    'H2
                    colN = nD.Nodes.FindByName("h2")
                    ' The sidebar heading is the first h2, or the first h1 when there is no h2.
                    ' Either way it is registered under 'h2', and priAggiornaMenu and the search
                    ' Init write the heading text into it.
                    If colN.Count = 0 Then
                        colN = nD.Nodes.FindByName("h1")
                    End If
                    If colN IsNot Nothing AndAlso TypeOf colN(0) Is DHtmlElement Then
                        FavouriteNodes("h2") = colN(0)
                    End If

                    'Elementi UL
                    colN = nD.Nodes.FindByName("div")
                    ' The link list is the first div, or the first ul if the sidebar has no div.
                    ' Its element children are numbered like the main menu, but here 'class{i}' is
                    ' the li, which carries the class attribute, and '{i}' is the anchor.
                    If colN.Count = 0 Then
                        colN = nD.Nodes.FindByName("ul")
                    End If
                    If colN IsNot Nothing AndAlso TypeOf colN(0) Is DHtmlElement Then
                        nD = colN(0)
                        'Elementi li
                        Dim i As Integer = 0
                        For Each n As DHtmlNode In nD.Nodes
                            If TypeOf n Is DHtmlElement Then
                                Dim eP As DHtmlElement
                                Dim eC As DHtmlElement
                                eP = n
                                eC = eP
                                'Cerco A nella collection altrimenti aggiungo una ref al parent
                                If eP.Name = "li" Then
                                    'Ci sta l'ancora dentro
                                    colN = eP.Nodes.FindByName("a")
                                    If colN.Count > 0 Then
                                        eC = colN(0)
                                    Else
                                        eC = Nothing
                                    End If
                                End If
                                If eC IsNot Nothing Then
                                    'Modificare l'HTML per il link
                                    If cEngine Is Nothing Then
                                        ' Without a search engine, sidebar slot i links to menu
                                        ' page i through CreateURL; for example, the third slot
                                        ' gets a menu.cem link with path 2. In machine mode
                                        ' GoToPage reads the same number as an enHomeMacchina
                                        ' page. On a search page every link just jumps to #inizio.
                                        eC.Attributes("href").Value = CreateURL(i)
                                    Else
                                        eC.Attributes("href").Value = "#inizio"
                                    End If

                                    If Not eP.Attributes.HasAttribute("class") Then
                                        'Aggiungo attributo classe vuoto
                                        Dim a As New DHtmlAttribute
                                        a.Name = "class"
                                        a.Value = String.Empty
                                        eP.Attributes.Add(a)
                                    End If

                                    'Creo i link
                                    FavouriteNodes(String.Concat("class", i)) = eP
                                    FavouriteNodes(String.Concat(i)) = eC
                                    'Aggiorno il contatore
                                    i += 1
                                End If
                            End If
                        Next
                    End If
                End If

                'UL, Footer
                If nFavouriteNodes.ContainsKey("footer") Then
                    ' The bottom menu is the span at index 1 inside the footer's first div. Each
                    ' anchor among its nodes becomes 'class{i}bottom', and cEngine_eRunningChanged
                    ' edits the first one through 'class0bottom'.
                    nD = FavouriteNodes("footer")
                    'DIV bottommenu
                    colN = nD.Nodes.FindByName("div")
                    If colN IsNot Nothing AndAlso TypeOf colN(0) Is DHtmlElement Then
                        nD = colN(0)
                        colN = nD.Nodes.FindByName("span")
                        If colN IsNot Nothing AndAlso TypeOf colN(0) Is DHtmlElement Then
                            nD = colN(1)
                            FavouriteNodes("bottommenu") = nD

                            'Ricerco e assegno gli ID al menu sotto
                            Dim i As Integer = 0
                            Dim n As DHtmlNode
                            For Each n In nD.Nodes
                                If TypeOf n Is DHtmlElement AndAlso n.NodeName = "a" Then
                                    FavouriteNodes(String.Concat("class", i, "bottom")) = n
                                    i += 1
                                End If
                            Next
                        End If
                    End If
                End If

                'Aggiornamento eseguito
                priInitNodi = True
            End If

        End If

    End Function


    ''' <summary>
    ''' Ritorna la URI opportunamente formattata e compilata, con i parametri da iPara
    ''' associati a iPagina.
    ''' </summary>
    ''' <returns>Un valore di ritorno stringa della Uri, campo Uri RawUrl.</returns>
    ''' <remarks>Sostituisce i parametri indicati con quelli specificati.</remarks>
    Public Function CreateURL(ByVal iPagina As absHomeGenerator.enHomeMenu, ByVal ParamArray sPara() As String) As String

        ' Builds a menu.cem link whose path is the page number and whose query is all parameters
        ' joined without separators, so callers pass ready-made pieces. For example, page 1 with
        ' "10" gives path 1 and query ?10, which Navigate turns back into GoToPage(1, True, "10").
        Dim sUrl As String
        Dim sTemp As String
        Dim iFin As Integer
        Dim i As Integer
        Dim u As UriBuilder

        'Numero della pagina
        sUrl = CInt(iPagina).ToString

        'Concatenazione parametri ?chiave=valore&al=tra
        sTemp = String.Empty
        ' Any number of parameters is accepted and concatenated in the order given.
        If sPara.Length > 0 Then
            iFin = sPara.Length - 1
            For i = 0 To iFin
                sTemp &= sPara(i)
            Next
        End If

        'Generazione URI
        u = New UriBuilder("http:", "menu.cem", 80, sUrl, "?" & sTemp)

        'Inserimento parametri
        Return u.Uri.ToString
    End Function

    ''' <summary>
    ''' Shorthand for links with no selected sub-record. GUIDSEL is filled with Guid.Empty, which
    ''' Navigate treats as no selection.
    ''' </summary>
    Public Function CreateURL(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal iFinestra As absHomeGenerator.enTipoFinestraLink) As String
        Return CreateURL(sOggetto, gGUID, Guid.Empty, iFinestra)
    End Function

    ''' <summary>
    ''' Every placeholder of upObjectURI is filled: the window kind as its integer value and both
    ''' GUIDs in their default string form, which Navigate's New Guid(...) parses back.
    ''' </summary>
    Public Function CreateURL(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal gGUIDSel As Guid, ByVal iFinestra As absHomeGenerator.enTipoFinestraLink) As String

        Dim e As Framework.Core.UriTemplate.IResolver
        Dim d As New Dictionary(Of String, String)
        Dim sPattern As String = String.Empty

        d.Add("Finestra", CInt(iFinestra).ToString)
        d.Add("Oggetto", sOggetto)
        d.Add("GUID", gGUID.ToString)
        d.Add("GUIDSEL", gGUIDSel.ToString)

        sPattern = Me.upObjectURI.ToString

        e = New Jallavik.Framework.Core.UriTemplate.DictionaryResolver(d)

        Return Jallavik.Framework.Core.UriTemplate.UriTemplate.Expand(sPattern, e)
    End Function

    Public Overrides Function Navigate(ByVal uURL As System.Uri) As Boolean

        ' Returns True when the URL uses one of the hosts menu.cem, help.cem, ctrl.cem or
        ' object.cem and has been handled here. Any other host leaves it False.
        Dim boRed As Boolean = False

        If uURL.Host = "menu.cem" Then
            Dim iPag As Integer = 0
            If uURL.Segments.Length > 1 Then
                iPag = CInt(uURL.Segments(1).Substring(0, 1))
            End If
            ' A query forces a refresh (True) and passes the whole query, minus its question mark,
            ' as the single page parameter. A link without a query calls the one-argument GoToPage
            ' overload.
            If Not String.IsNullOrEmpty(uURL.Query) Then
                'Richiesta ridefinizione indicizzazione
                'menu.cem/4?String01=Jallavik
                boRed = GoToPage(iPag, True, uURL.Query.Substring(1))
            Else
                'Semplice richiesta di pagina
                boRed = GoToPage(iPag)
            End If

        ElseIf uURL.Host = "help.cem" Then
            Dim sHelp As String = String.Empty
            ' A topic name without the .htm extension gets it appended; for example, the path
            ' segment intro becomes intro.htm. The help file is then opened on that topic, owned
            ' by the main form.
            If uURL.Segments.Length > 1 Then
                sHelp = uURL.Segments(1)
                If Not sHelp.EndsWith(".htm") Then
                    sHelp &= ".htm"
                End If
            End If

            'Aprire l'argomento della guida indicato in 
            System.Windows.Forms.Help.ShowHelp(clThreadSafeCalls.MainForm, _
                                               BaseApp.HelpFile, _
                                               Windows.Forms.HelpNavigator.Topic, _
                                               sHelp)

            boRed = True

        ElseIf uURL.Host = "ctrl.cem" Then
            Dim sAction As String = String.Empty
            If uURL.Segments.Length > 1 Then
                sAction = uURL.Segments(1)
            End If

            Select Case sAction
                Case "stop"
                    OnAbortBackgroundThread()
                Case "start"
                    OnAbortBackgroundThread()
            End Select

            ' Control links are reported as handled whatever the action segment contains.
            boRed = True

        ElseIf uURL.Host = "object.cem" Then
            ' The URL is matched against upObjectURI. A window opens only when Finestra is numeric
            ' and Oggetto is present; otherwise nothing opens, but the link still counts as
            ' handled.
            Dim mObj As IDictionary(Of String, String) = upObjectURI.Parse(uURL.ToString)

            If mObj.ContainsKey("Finestra") AndAlso IsNumeric(mObj.Item("Finestra")) Then
                'Richiamata finestra dell'oggetto
                Dim enF As enTipoFinestraLink = CInt(mObj.Item("Finestra"))
                Dim gG As Guid = Guid.Empty
                Dim gS As Guid = Guid.Empty
                Dim sO As String = String.Empty

                If mObj.ContainsKey("Oggetto") Then
                    'Chiave oggetto obbligatoria
                    sO = mObj.Item("Oggetto")

                    If mObj.ContainsKey("GUID") Then
                        ' New Guid throws on text that is not in GUID format. That exception is
                        ' not caught in Navigate and reaches its caller.
                        gG = New Guid(mObj.Item("GUID"))
                    End If

                    If mObj.ContainsKey("GUIDSEL") Then
                        gS = New Guid(mObj.Item("GUIDSEL"))
                    End If

                    Select Case enF
                        ' For Documento, a non-empty GUIDSEL is passed in the options dictionary
                        ' under the GUIDSEL key. An empty GUIDSEL opens the document with no
                        ' options.
                        Case enTipoFinestraLink.Documento

                            'Record corrente considerato tale se presente l'id secondario su
                            'GUID Parent o GUID Selezionato
                            If gS <> Guid.Empty Then
                                Dim DC As New Dictionary(Of String, Object)(1)
                                DC.Add("GUIDSEL", gS)
                                OnOpenDOC(sO, gG, DC)
                            Else
                                OnOpenDOC(sO, gG)
                            End If

                        Case enTipoFinestraLink.Gestione
                            ' Gestione builds the manager options per object. Norma and CheckList
                            ' both open the Norma manager, filtered on Tipo so check lists (Tipo
                            ' CKL) and other norms appear separately. Utente gets its own titles.
                            ' Any other object gets titles from Amministrazione plus the object
                            ' name and an image list named Stato plus that name; for example,
                            ' Progetto gives StatoProgetto.
                            Dim DC As New Dictionary(Of String, Object)
                            Dim stmp As String = String.Empty
                            If sO = "Utente" Then
                                DC.Add("TitleWin", BaseApp.GetString("Gestione utenti"))
                                DC.Add("TitleBig", BaseApp.GetString("Tutti gli utenti"))
                                DC.Add("IMAGELIST.NAME", "UtentePrivilegio")
                                DC.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                            ElseIf sO = "Norma" Then
                                stmp = " Tipo <> 'CKL' "
                                DC.Add("TitleWin", BaseApp.GetString("Gestione norme"))
                                DC.Add("TitleBig", BaseApp.GetString("Tutte le norme"))
                                DC.Add("IMAGELIST.NAME", "NormaTipo")
                                DC.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                            ElseIf sO = "CheckList" Then
                                sO = "Norma"
                                stmp = " Tipo = 'CKL' "
                                DC.Add("TitleWin", BaseApp.GetString("Gestione check list"))
                                DC.Add("TitleBig", BaseApp.GetString("Tutte le check list"))
                                DC.Add("IMAGELIST.NAME", "NormaTipo")
                                DC.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                            Else
                                DC.Add("TitleWin", String.Concat(BaseApp.GetString("Amministrazione"), " ", sO))
                                DC.Add("TitleBig", String.Concat(BaseApp.GetString("Amministrazione"), " ", sO))
                                DC.Add("IMAGELIST.NAME", String.Concat("Stato", sO))
                                DC.Add("IMAGELIST.FORMAT", "16;24;32;48;")
                            End If
                            ' The link's main GUID, not GUIDSEL, is passed under the GUIDSEL key.
                            DC.Add("GUIDSEL", gG)
                            OnOpenMAN(sO, String.Empty, stmp, DC)

                        Case enTipoFinestraLink.Home
                            'E' una macchina
                            OnOpenHome(gG.ToString)

                        Case enTipoFinestraLink.NonApplicabile
                            ' NonApplicabile opens a named utility window with the GUID as text
                            ' and the shared dataset. r is passed in but not read again in this
                            ' method.
                            Dim r As DialogResult = Windows.Forms.DialogResult.None
                            'Funzioni di utilita' particolari e speciali
                            OnOpenWIN(sO, gG.ToString, ds, r)

                        Case enTipoFinestraLink.Proprieta
                            'Se ID Record vuoto, lancia finestra per assegnare nuovo ID
                            OnOpenPRO(sO, gG)
                    End Select
                End If
            End If

            boRed = True

        End If

        Return boRed
    End Function


    ''' <summary>
    ''' Fa cambiare la pagina corrente, rigenerando il documento HTML. Effettua anche il download
    ''' dei dati necessari al nuovo contenuto.
    ''' </summary>
    ''' <param name="iPagina">Nuovo argomento da visualizzare, passare una costante di tipo enHomeMacchina
    ''' o enHomeMenu.</param>
    ''' <returns>True in caso di generazione completata con successo, False in caso contrario.</returns>
    ''' <remarks>Questo metodo richiama dopo aver effettuato le modifiche priGeneraHTMLPagina,
    ''' priGeneraHTMLPaginaMacchina, priGeneraElencoPagineRicerche.
    ''' </remarks>
    Public Overrides Function GoToPage(ByVal iPagina As Integer, ByVal boAutoRefresh As Boolean, ByVal ParamArray sPara() As String) As Boolean

        ' Returns True only when the generated HTML was parsed into the document and saved. Errors
        ' raised while generating the content are shown on the page itself and still end in True.
        Dim b As Boolean = False

        Dim dicKV As Dictionary(Of String, String)
        Dim colN As DHtmlNodeCollection

        'Svuoto il contenuto ed esco
        sbDocumentText = New System.Text.StringBuilder(1024)
        ' Stored before anything else, so the news thread's callback can tell when it finishes
        ' whether News is still the page on display.
        iPaginaVista = iPagina

        ' The old content nodes are removed first thing, and the new ones are attached only in the
        ' Finally block, so even an error page replaces the old content.
        Try

            'Cancello il contenuto comunque
            FavouriteNodes("content").Nodes.Clear()

            'Aggiornamento menu
            priAggiornaMenu(iPagina)

            'Aggiunta disclaimer esplicito versione IE < 7
            If BaseApp.Current.EventMan.IEVersion.Major <= 6 Then
                ' For browser major version 6 or lower, a copy of the sidebar markup is written
                ' into the content with its id swapped for layout classes. The swap needs the
                ' exact text <div id="sidebar">; any other form leaves the copy with its id.
                sbDocumentText.AppendLine(FavouriteNodes("sidebar").HTML.Replace("<div id=""sidebar"">", _
                        "<div class=""width15 floatLeft leftColumn"">"))
            End If

            ' In general mode the integer is read as an enHomeMenu page. A value outside that enum
            ' gets no h1 and falls to the placeholder branch of priGeneraHTMLPagina.
            If GUIDMacchina = Guid.Empty Then

                'Se sono in stato iniziale allora genero elenco coi recenti etc.
                Dim enPagina As enHomeMenu = iPagina

                'Genero la pagina in base alle scelte dell'utente
                sbDocumentText.AppendLine("<div class='width75 floatRight'>")
                ' These two divs are closed after the page body. priGeneraHTMLPagina may write
                ' markup that closes them early and opens a second pair, as the news page does.
                sbDocumentText.AppendLine("<div class='gradient'>")

                Select Case enPagina
                    Case enHomeMenu.Home
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Pagina iniziale"), "</h1>"))
                    Case enHomeMenu.MacchineRecenti
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Macchine recenti"), "</h1>"))
                    Case enHomeMenu.MacchineDaTerminare
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Macchine da terminare"), "</h1>"))
                    Case enHomeMenu.Normativa
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Normativa"), "</h1>"))
                    Case enHomeMenu.Amministrazione
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Amministrazione"), "</h1>"))
                    Case enHomeMenu.Store
                        sbDocumentText.AppendLine( _
                        "<h1>Store</h1>")
                    Case enHomeMenu.News
                        sbDocumentText.AppendLine( _
                        "<h1>News</h1>")
                    Case enHomeMenu.LinkEsterni
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Link esterni"), "</h1>"))
                End Select

                'GEnerazione pagina
                priGeneraHTMLPagina(sbDocumentText, enPagina, sPara)

                'Chiudo DIV principali
                sbDocumentText.AppendLine("</div></div>")

            Else
                ' Machine data is reloaded only on auto-refresh navigations. Init's first GoToPage
                ' passes False, so the first machine page uses whatever ds already holds.
                If boAutoRefresh Then
                    'Aggiorno ceh riguarda la macchina solo se in refresh
                    SyncMacchine()
                End If

                'Se sono in stato macchina allora genero
                'qualcosa di decisamente diverso...
                Dim enPagina As enHomeMacchina = iPagina

                'Genero la pagina in base alle scelte dell'utente
                sbDocumentText.AppendLine("<div class='width75 floatRight'>")
                sbDocumentText.AppendLine("<div class='gradient'>")
                Select Case enPagina
                    Case enHomeMacchina.Home
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Dati macchina"), "</h1>"))
                    Case enHomeMacchina.NormeApplicate
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Norme applicate"), "</h1>"))
                    Case enHomeMacchina.FascicoloTecnico
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Fascicolo tecnico"), "</h1>"))
                    Case enHomeMacchina.Documentazione
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Documentazione"), "</h1>"))
                    Case enHomeMacchina.Manutenzione
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Manutenzione"), "</h1>"))
                    Case enHomeMacchina.StatoAvanzamento
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Stato avanzamento"), "</h1>"))
                    Case enHomeMacchina.LinkEsterni
                        sbDocumentText.AppendLine( _
                        String.Concat("<h1>", BaseApp.GetString("Link esterni"), "</h1>"))
                End Select
                priGeneraHTMLPaginaMacchina(sbDocumentText, enPagina, sPara)

                'Chiudo DIV principali
                sbDocumentText.AppendLine("</div></div>")

            End If

        Catch ex As System.Net.WebException
            'Errore di Web Request
            sbDocumentText.AppendLine("<h3>Errore di collegamento</h3>")
            ' A WebException from generation ends up here, including a news retrieval error of
            ' that type rethrown by priGeneraHTMLPagina. The text is appended after whatever was
            ' already written, and the proxy hint is added only when the configured proxy has an
            ' address.
            sbDocumentText.AppendLine("<p>Si e' verificato un errore in fase di caricamento della pagina Web.<br><br>")
            sbDocumentText.AppendLine("<strong>Maggiori dettagli</strong><br>")
            sbDocumentText.AppendFormat("{0}<br>{1}.<br><br>", ex.Message, ex.Status.ToString)
            Dim p As Net.WebProxy = BaseApp.Current.MyProxy.GetProxy
            If p.Address IsNot Nothing Then
                sbDocumentText.AppendLine("<p>Qualora il collegamento avvenga tramite proxy, assicurarsi che le impostazioni e le credenziali specificate siano corrette.")
            End If

        Catch ex As Exception

            ' Any other error gets its own pair of column divs and shows the exception's message,
            ' source and stack trace.
            sbDocumentText.AppendLine("<div class='width75 floatRight'>")
            sbDocumentText.AppendLine("<div class='gradient'>")
            sbDocumentText.AppendLine("<h2>Errore di caricamento</h2>")
            sbDocumentText.AppendLine("<blockquote class='exclamation'><p>Si e' verificato un errore in fase di caricamento della pagina.</p></blockquote>")
            sbDocumentText.AppendLine("<p><strong>Maggiori dettagli</strong><br>")
            sbDocumentText.AppendFormat("{0}<br><br>{1}<br><br>{2}", ex.Message, ex.Source, ex.StackTrace)
            sbDocumentText.AppendLine("</p></div></div>")

        Finally

            'Novita 2006 utilizzo popolazione delle collections per l'autorefresh
            dicKV = New Dictionary(Of String, String)(10)
            ' The Finally block always tries to turn sbDocumentText into nodes under 'content',
            ' whether generation succeeded or wrote an error page.
            Dim sKey As String

            ' FastParser turns the whole text into nodes. priRecursiveAddToFavourites attaches the
            ' top-level nodes to 'content', registers each element with an id, and records each
            ' key's class in dicKV. The file is saved before OnRefresh is raised, so TempFile
            ' already holds the new page when listeners run.
            Try
                'Parserizzazione
                colN = FastParser(sbDocumentText.ToString)

                'hash delle chiave + salvataggio popolazione del dictionary + preservazione eventi incrociati
                priRecursiveAddToFavourites(colN, String.Empty, dicKV)

                'Emetto il nuovo file temporaneo
                htmPagina.Save(TempFile)

                'Se sono qui, non ha generato eccezioni, quindi lancio evento
                If boAutoRefresh Then OnRefresh(iPagina)

                'Ritorna stato ok se arrivo qui
                b = True

            Catch ex2 As Exception
                ' A failure here discards dicKV, so no background loaders start for a page that
                ' was not saved.
                dicKV = Nothing
            Finally
                If dicKV IsNot Nothing Then
                    For Each sKey In dicKV.Keys
                        ' A container whose class is exactly autorefresh gets its loader run on a
                        ' new background thread. For example, the store div is keyed
                        ' content.store, and priGeneraHTMLPagina registers the store loader under
                        ' content.store. A class list such as 'autorefresh x' does not match.
                        If dicKV.Item(sKey) = "autorefresh" Then
                            Dim dDPL As [Delegate] = Me.BackgroundLoaderDelegate(sKey)
                            ' Keys with no registered delegate, or with a delegate that is not a
                            ' ThreadStart, are skipped without notice.
                            If dDPL IsNot Nothing AndAlso TypeOf (dDPL) Is Threading.ThreadStart Then
                                Dim tBG As New System.Threading.Thread(DirectCast(dDPL, Threading.ThreadStart))
                                'Non importante che viene ammazzata alla chiusura
                                tBG.IsBackground = True
                                ' The thread name carries the container key, for example
                                ' clHomeGenerator.Content.BackgroundLoader.content.store.
                                tBG.Name = String.Concat("clHomeGenerator.Content.BackgroundLoader.", sKey)

                                'Partenza Thread
                                tBG.Start()
                            End If
                        End If
                    Next sKey
                End If
            End Try
        End Try

        Return b

    End Function

    ''' <summary>
    ''' Prepares for a new search: stored result pages are emptied and the per-page counter
    ''' restarts, so the next appended result opens a new first page. SearchPageIndex and the pages
    ''' node are left as they are.
    ''' </summary>
    Public Overrides Sub Reset()
        'Null the variables
        If lisSearchPages IsNot Nothing AndAlso lisSearchPages.Count > 0 Then
            lisSearchPages.Clear()
        End If

        iResultsInPage = 0
    End Sub


#End Region

#Region " Protected stuff "

    ''' <summary>
    ''' Accede ed imposta n raccolta dizionario per Lazy loading
    ''' </summary>
    ''' <param name="sKey"></param>
    ''' <remarks></remarks>
    Protected Overridable Default Property BackgroundLoaderDelegate(ByVal sKey As String) As [Delegate]
        Get
            ' Lookup of the loaders GoToPage starts for autorefresh containers. An unknown key
            ' gives Nothing rather than an exception, and the dictionary is created on first use
            ' by either accessor.
            Dim d As [Delegate] = Nothing

            If dicBackgroundLoaderDelegate Is Nothing Then
                dicBackgroundLoaderDelegate = New Dictionary(Of String, [Delegate])
            End If

            If Not dicBackgroundLoaderDelegate.TryGetValue(sKey, d) Then
                Return Nothing
            End If

            Return d
        End Get
        Set(ByVal value As [Delegate])
            If dicBackgroundLoaderDelegate Is Nothing Then
                dicBackgroundLoaderDelegate = New Dictionary(Of String, [Delegate])
            End If

            ' Setting a key again replaces the earlier delegate, so each container holds at most
            ' one loader.
            If dicBackgroundLoaderDelegate.ContainsKey(sKey) Then
                dicBackgroundLoaderDelegate.Remove(sKey)
            End If
            dicBackgroundLoaderDelegate.Add(sKey, value)
        End Set
    End Property

    ''' <summary>
    ''' Risultati su pagina attuale.
    ''' </summary>
    ''' <remarks></remarks>
    Private iResultsInPage As Integer = 0

    ''' <summary>
    ''' Counts the results on the last stored page. Reading the property wraps the counter to 0 once
    ''' it has reached RESULTS_PER_PAGE, and that is how cEngine_eAppendResult knows to start a new
    ''' page: after the 20th result the counter is 20, the next read returns 0, and the 21st result
    ''' opens page two.
    ''' </summary>
    Protected Property ResultsInPage() As Integer
        Get
            If iResultsInPage >= RESULTS_PER_PAGE Then
                iResultsInPage = 0
            End If

            Return iResultsInPage
        End Get
        Set(ByVal value As Integer)
            iResultsInPage = value
        End Set
    End Property

#End Region

#Region " Private members "

    ''' <summary>
    ''' Raccolta hash relativa alla generazione asincrona del contenuto in 
    ''' background.
    ''' </summary>
    ''' <remarks>Nella raccolta la chiave e' l'ID del contenitore (node.id) mentre il
    ''' valore e' il Delegate da lanciare.</remarks>
    Private dicBackgroundLoaderDelegate As Dictionary(Of String, [Delegate])

    ''' <summary>
    ''' Aggiorna i dati assieme al menu in alto da visualizzare.
    ''' </summary>
    ''' <param name="iPagina">Pagina da visualizzare.</param>
    ''' <returns>True se completata con successo.</returns>
    ''' <remarks></remarks>
    Private Function priAggiornaMenu(ByVal iPagina As Integer) As Boolean

        Dim dEl() As DHtmlElement
        ' sTesto(0) becomes the document title and sTesto(1) the sidebar heading. nResp is the
        ' main-menu anchor and nPaginaAttiva the sidebar li to mark active.
        Dim sTesto(1) As String
        Dim nResp As DHtmlElement = Nothing
        Dim nPaginaAttiva As DHtmlElement = Nothing

        'Cancello le classi
        For i As Integer = 0 To 4
            ' Main-menu slots 0 to 4 and sidebar slots 0 to 7 are cleared first. Each loop stops
            ' at the first slot that comes back as Nothing, so shorter menus work as long as their
            ' slots are contiguous.
            Dim n As DHtmlElement = _
                FavouriteNodes(String.Concat("class", i, "top"))
            If n Is Nothing Then
                Exit For
            End If
            n.Attributes("class").Value = String.Empty
        Next
        For i As Integer = 0 To 7
            Dim n As DHtmlElement = _
                FavouriteNodes(String.Concat("class", i))
            If n Is Nothing Then
                Exit For
            End If
            n.Attributes("class").Value = String.Empty
        Next

        ' In general mode, Home through Amministrazione all light main-menu slot 0, while Store,
        ' News and LinkEsterni light slots 1, 2 and 3. The sidebar slot always equals the page
        ' number; for example, News lights class2top and class6.
        If GUIDMacchina = Guid.Empty Then

            'Se sono in stato iniziale allora genero 
            Select Case CType(iPagina, enHomeMenu)
                Case enHomeMenu.Home
                    sTesto(0) = String.Empty
                    sTesto(1) = BaseApp.GetString("Pagina iniziale")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class0")
                Case enHomeMenu.MacchineRecenti
                    sTesto(0) = BaseApp.GetString("Recenti")
                    sTesto(1) = BaseApp.GetString("Macchine recenti")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class1")
                Case enHomeMenu.MacchineDaTerminare
                    sTesto(0) = BaseApp.GetString("Da fare")
                    sTesto(1) = BaseApp.GetString("Macchine da finire")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class2")
                Case enHomeMenu.Normativa
                    sTesto(0) = BaseApp.GetString("Norme")
                    sTesto(1) = BaseApp.GetString("Normativa")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class3")
                Case enHomeMenu.Amministrazione
                    sTesto(0) = "Admin"
                    sTesto(1) = BaseApp.GetString("Amministrazioni")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class4")
                Case enHomeMenu.Store
                    sTesto(0) = "Store"
                    sTesto(1) = "Store"
                    nResp = FavouriteNodes("class1top")
                    nPaginaAttiva = FavouriteNodes("class5")
                Case enHomeMenu.News
                    sTesto(0) = "News"
                    sTesto(1) = BaseApp.GetString("Notizie online")
                    nResp = FavouriteNodes("class2top")
                    nPaginaAttiva = FavouriteNodes("class6")
                Case enHomeMenu.LinkEsterni
                    sTesto(0) = BaseApp.GetString("Link")
                    sTesto(1) = BaseApp.GetString("Collegamenti")
                    nResp = FavouriteNodes("class3top")
                    nPaginaAttiva = FavouriteNodes("class7")
            End Select

        Else

            'Se sono in stato macchina allora genero qualcosa di decisamente diverso...
            Select Case CType(iPagina, enHomeMacchina)
                ' In machine mode every page lights main-menu slot 0 except LinkEsterni, which
                ' lights slot 1. The sidebar slot again equals the page number.
                Case enHomeMacchina.Home
                    sTesto(0) = BaseApp.GetString("Dati")
                    sTesto(1) = BaseApp.GetString("Dati macchina")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class0")
                Case enHomeMacchina.NormeApplicate
                    sTesto(0) = BaseApp.GetString("Norme applicate")
                    sTesto(1) = BaseApp.GetString("Norme applicate")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class1")
                Case enHomeMacchina.FascicoloTecnico
                    sTesto(0) = BaseApp.GetString("Fascicolo tecnico")
                    sTesto(1) = BaseApp.GetString("Fascicolo tecnico")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class2")
                Case enHomeMacchina.Documentazione
                    sTesto(0) = BaseApp.GetString("Documentazione")
                    sTesto(1) = BaseApp.GetString("Documentazione")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class3")
                Case enHomeMacchina.Manutenzione
                    sTesto(0) = BaseApp.GetString("Manutenzione")
                    sTesto(1) = BaseApp.GetString("Manutenzione")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class4")
                Case enHomeMacchina.StatoAvanzamento
                    sTesto(0) = BaseApp.GetString("Stato")
                    sTesto(1) = BaseApp.GetString("Stato avanzamento")
                    nResp = FavouriteNodes("class0top")
                    nPaginaAttiva = FavouriteNodes("class5")
                Case enHomeMacchina.LinkEsterni
                    sTesto(0) = BaseApp.GetString("Link")
                    sTesto(1) = BaseApp.GetString("Collegamenti")
                    nResp = FavouriteNodes("class1top")
                    nPaginaAttiva = FavouriteNodes("class6")
            End Select

        End If

        'Imposto classe attiva sui due nodi
        If nResp IsNot Nothing Then
            ' A page outside the enum leaves both references Nothing, so no item is marked active,
            ' and both texts below become Nothing.
            nResp.Attributes("class").Value = "active"
        End If
        If nPaginaAttiva IsNot Nothing Then
            nPaginaAttiva.Attributes("class").Value = "active"
        End If

        'Scrivo Title e H2 di sidebar
        'Beta 3.1.0: Devo riaggiungere h2 per layout orribile in IE6
        dEl = New DHtmlElement() {FavouriteNodes("title"), _
                        FavouriteNodes("h2")}
        Dim pT As DHtmlText
        For Each el As DHtmlElement In dEl
            If el.Nodes(0) IsNot Nothing AndAlso TypeOf el.Nodes(0) Is DHtmlText Then
                pT = el.Nodes(0)

                If el.Name = "title" Then
                    'Se title
                    pT.Text = sTesto(0)
                ElseIf el.Name = "h2" Then
                    'Se h2
                    pT.Text = sTesto(1)
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Genera l'html in modo da evitare sbavature grafiche
    ''' </summary>
    ''' <returns>True se la pagina e' stata generata.</returns>
    ''' <remarks></remarks>
    Private Function priGeneraHTMLPagina(ByVal sb As System.Text.StringBuilder, ByVal iPagina As enHomeMenu, ByVal ParamArray sPara() As String) As Boolean

        ' Appends the body of one general-home page to sb, below the h1 that GoToPage has already
        ' written. Database pages fill ds first, and the Store and News pages may register or
        ' start background work. Any exception escapes to GoToPage's Catch blocks.
        Dim b As Boolean = False

        Dim qObj As IDataObject(Of DataSet)
        Dim cmd As DataObjectCommand
        Dim dV As DataView

        Select Case iPagina
            Case enHomeMenu.Home
                'Render utente
                If Not String.IsNullOrEmpty(My.User.Name) Then
                    ' The greeting includes the user name only when My.User.Name is not empty.
                    sb.AppendFormat("<h2>{0}</h2>", BaseApp.GetStringFormat("Benvenuto in {0}, {1}!", BaseApp.Current.PublicName, My.User.Name))
                Else
                    sb.AppendFormat("<h2>{0}</h2>", BaseApp.GetStringFormat("Benvenuto in {0}!", BaseApp.Current.PublicName))
                End If

                'Home, avverto se Windows deprecato
                Dim boWarnWindowVersion As Boolean = False
                ' The warning is set for OS version 5.0, for 5.1 with a build below 2600, and for
                ' 6.0 with a build below 6001. For example, 6.0.6000 warns, while 6.0.6001 and any
                ' 6.1 do not.
                With System.Environment.OSVersion
                    Select Case .Version.Major
                        Case 5
                            If .Version.Minor = 0 Then
                                'Windows 2000
                                boWarnWindowVersion = True
                            ElseIf .Version.Minor = 1 Then
                                'Windows XP
                                boWarnWindowVersion = .Version.Build < 2600
                            End If
                        Case 6
                            If .Version.Minor = 0 Then
                                'Windows Vista
                                boWarnWindowVersion = .Version.Build < 6001
                            End If
                    End Select
                End With

                sb.AppendLine(BaseApp.GetString("Seleziona una delle opzioni laterali per iniziare a lavorare con le macchine o coi progetti."))
                sb.AppendLine(String.Concat(BaseApp.GetString("Le funzioni News e Link Esterni permettono di accedere alle ultime notizie disponibili per la Normativa."), "<br><br>"))
                If boWarnWindowVersion Then
                    sb.AppendFormat("<p><b>Attenzione!</b>La tua versione di Windows (<i>{0}</i>) dalla prossima versione <b>NON</b> sarà più supportata. ", _
                                    System.Environment.OSVersion.VersionString)
                    sb.AppendLine("Per poter installare i prossimi aggiornamenti occorre una delle seguenti versioni di Windows:</p>")
                    sb.AppendLine("<ul><li>Windows XP Service Pack 3 (32 bit)</li>")
                    sb.AppendLine("<li>Windows Vista Service Pack 1 o superiore (32/64 bit)</li>")
                    sb.AppendLine("<li>Windows 7 (32/64 bit)</li>")
                    sb.AppendLine("<li>Windows Server 2003/2008 (32/64 bit)</li></ul>")

                End If

            Case enHomeMenu.MacchineRecenti

                'Recupero il numero dalle parametriche
                Dim iLast As Integer = 10
                ' The first parameter, when numeric, is the number of rows to list. 0 lists them
                ' all, and non-numeric text keeps the default of 10.
                If sPara.Length > 0 AndAlso IsNumeric(sPara(0)) Then
                    iLast = CType(sPara(0), Integer)
                End If

                'Stampo il titolo della pagina
                If iLast <> 0 Then
                    sb.AppendFormat(String.Concat("<h2>", BaseApp.GetString("Ultime {0} macchine modificate"), "</h2>"), iLast)
                Else
                    sb.AppendLine( _
                    String.Concat("<h2>", BaseApp.GetString("Macchine modificate"), "</h2>"))
                End If

                'Change Page Buttons
                sb.AppendFormat(String.Concat("<p><a href=""{0}"">", BaseApp.GetString("Ultime"), " 10</a> - "), CreateURL(iPagina, "10"))
                ' The three links call this page again with 10, 20 (RESULTS_PER_PAGE) or 0, which
                ' Navigate passes back as sPara(0).
                sb.AppendFormat(String.Concat("<a href=""{0}"">", BaseApp.GetString("Ultime"), " 20</a> - "), CreateURL(iPagina, RESULTS_PER_PAGE))
                sb.AppendFormat(String.Concat("<a href=""{0}"">", BaseApp.GetString("Tutte"), "</a></p>"), CreateURL(iPagina, "0"))

                qObj = factory.Create("Macchina")

                'Eseguo la sincronizzazione di macchine, prelevando anche Statistiche
                'Infine visualizzo le ultime macchine modificate
                cmd = New DataObjectCommand("SyncMacchine", Nothing, _
                    "Macchina", "Statistiche")
                ' The fill refreshes Macchina and Statistiche in the shared ds. The Sort and
                ' RowFilter set next belong to the table's shared DefaultView, so they stay in
                ' effect for any other code that reads that view.
                qObj.Fill(ds, cmd)

                'Reperimento informazioni
                ds.Statistiche.DefaultView.Sort = "dtModifica DESC, dtCreazione DESC"
                ds.Statistiche.DefaultView.RowFilter = " Tabella = 'Macchina' "

                'Imposto default di visualizzazione solo su macchine
                dV = ds.Statistiche.DefaultView

                'Controllo se trovato dati
                If dV.Count > 0 Then

                    Dim qreR As cemfuDataSet.StatisticheRow
                    Dim rV As DataRowView
                    Dim i As Integer = 1

                    ' Each row shows a number, the name and model from the first related Macchina
                    ' row, the modification date when set, and a Home link that uses the
                    ' Statistiche row's own GUID as the machine GUID.
                    sb.AppendLine("<table class=""view""><tbody>")
                    ' i numbers rows from 1 and counts every statistics row, including rows
                    ' without a related machine; those rows come out without name and model cells.
                    For Each rV In dV
                        qreR = CType(rV.Row, cemfuDataSet.StatisticheRow)
                        sb.AppendLine("<tr>")
                        sb.AppendFormat("<td style=""width: 32px;"">{0}</td>", i)
                        If qreR.GetMacchinaRows.Length > 0 AndAlso qreR.GetMacchinaRows(0) IsNot Nothing Then
                            sb.AppendFormat("<td style=""width: 60%;"">{0}</td>", qreR.GetMacchinaRows(0).CI)
                            sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", qreR.GetMacchinaRows(0).Tipo)
                        End If
                        If Not qreR.IsdtModificaNull() Then
                            sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", qreR.dtModifica)
                        End If
                        sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", CreateURL("Macchina", qreR.GUID, enTipoFinestraLink.Home), "Home")
                        sb.AppendLine("</tr>")
                        i += 1

                        'Controllo parametro e limite
                        If iLast > 0 And i > iLast Then
                            ' Example: with iLast 10, i reaches 11 after the tenth row and the
                            ' loop ends. With iLast 0 the test never holds, so all rows are
                            ' listed.
                            Exit For
                        End If
                    Next
                    sb.AppendLine("</tbody></table>")

                Else
                    'Nessun output
                    sb.AppendLine( _
                    String.Concat("<p>", BaseApp.GetString("Nessuna macchina presente."), "</p>"))
                End If

            ' Same structure as the recent list, but sorted oldest first and listing only machines
            ' whose Stato is set and differs from TER. A machine with no Stato is left out as
            ' well.
            Case enHomeMenu.MacchineDaTerminare
                'Identico al paragrafo venuto prima

                'Recupero il numero dalle parametriche
                Dim iLast As Integer = 10
                If sPara.Length > 0 AndAlso IsNumeric(sPara(0)) Then
                    iLast = CType(sPara(0), Integer)
                End If

                'Stampo il titolo della pagina
                If iLast <> 0 Then
                    sb.AppendFormat(String.Concat("<h2>", BaseApp.GetString("Prime {0} macchine da terminare"), "</h2>"), iLast)
                Else
                    sb.AppendLine( _
                    String.Concat("<h2>", BaseApp.GetString("Tutte le macchine da terminare"), "</h2>"))
                End If

                'Change Page Buttons
                sb.AppendFormat(String.Concat("<p><a href=""{0}"">", BaseApp.GetString("Prime"), " 10</a> - "), CreateURL(iPagina, "10"))
                sb.AppendFormat(String.Concat("<a href=""{0}"">", BaseApp.GetString("Prime"), " 20</a> - "), CreateURL(iPagina, RESULTS_PER_PAGE))
                sb.AppendFormat(String.Concat("<a href=""{0}"">", BaseApp.GetString("Tutte"), "</a></p>"), CreateURL(iPagina, "0"))

                qObj = factory.Create("Macchina")

                'Eseguo la sincronizzazione di macchine, prelevando anche Statistiche
                'Infine visualizzo le ultime macchine modificate
                cmd = New DataObjectCommand("SyncMacchine", Nothing, "Macchina", "Statistiche")
                qObj.Fill(ds, cmd)

                'Reperimento informazioni
                ds.Statistiche.DefaultView.Sort = "dtModifica ASC, dtCreazione ASC"
                ds.Statistiche.DefaultView.RowFilter = " Tabella = 'Macchina' "

                'Imposto default di visualizzazione solo su macchine
                dV = ds.Statistiche.DefaultView

                'Controllo se trovato dati
                If dV.Count > 0 Then

                    Dim qreR As cemfuDataSet.StatisticheRow
                    Dim rV As DataRowView
                    Dim i As Integer = 1

                    sb.AppendLine("<table class=""view""><tbody>")
                    For Each rV In dV

                        'Mostro solo le macchine non terminate
                        qreR = CType(rV.Row, cemfuDataSet.StatisticheRow)
                        ' i grows only for rows that are written, so the limit counts listed
                        ' machines. With iLast 10, the loop may pass over many finished machines
                        ' before ten unfinished ones are listed.
                        If qreR.GetMacchinaRows.Length > 0 AndAlso qreR.GetMacchinaRows(0) IsNot Nothing AndAlso Not qreR.GetMacchinaRows(0).IsStatoNull AndAlso qreR.GetMacchinaRows(0).Stato <> "TER" Then
                            sb.AppendLine("<tr>")
                            sb.AppendFormat("<td style=""width: 32px;"">{0}</td>", i)
                            sb.AppendFormat("<td style=""width: 60%;"">{0}</td>", qreR.GetMacchinaRows(0).CI)
                            sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", qreR.GetMacchinaRows(0).Tipo)
                            If Not qreR.IsdtModificaNull() Then
                                sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", qreR.dtModifica)
                            End If
                            sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", CreateURL("Macchina", qreR.GUID, enTipoFinestraLink.Home), "Home")
                            sb.AppendLine("</tr>")
                            i += 1
                        End If

                        'Controllo parametro e limite
                        If iLast > 0 And i > iLast Then
                            Exit For
                        End If
                    Next
                    sb.AppendLine("</tbody></table>")

                Else
                    'Nessun output
                    sb.AppendLine( _
                    String.Concat("<p>", BaseApp.GetString("Nessuna macchina presente."), "</p>"))
                End If

            Case enHomeMenu.Normativa
                sb.AppendLine( _
                    String.Concat("<h2>", BaseApp.GetString("Aggiornamenti"), "</h2>"))

                'Aggiornamenti per norme armonizzate e non
                sb.Append("<b>")
                sb.AppendLine(BaseApp.GetString("Norme armonizzate"))
                sb.Append(": ")
                sb.Append("</b><a href=""http://www.news-portal.example/pagina_15_Ultime_comunicazioni.html"">")
                sb.Append(BaseApp.GetString("Ultime comunicazioni"))
                sb.AppendLine("<br></a><b>")
                sb.AppendLine(BaseApp.GetString("Altre norme"))
                sb.Append(": ")
                sb.Append("</b><a href=""http://www.news-portal.example/filecem.php"">")
                sb.Append(BaseApp.GetString("Norme CEM"))
                sb.AppendLine("<br></a>")

                sb.AppendLine(
                        String.Concat("<h2>", BaseApp.GetString("Norme presenti"), "</h2>")
                    )
                qObj = factory.Create("Norma")

                'Eseguo la sincronizzazione delle norme, prelevando anche Statistiche
                cmd = New DataObjectCommand( _
                   "SyncNorme", Nothing, _
                   "Norma", "Statistiche")

                ' The emptiness test below counts all Norma rows, while the table lists only rows
                ' whose Tipo is not CKL, sorted by CI.
                qObj.Fill(ds, cmd)

                'Reperimento informazioni
                If ds.Norma.Rows.Count > 0 Then
                    sb.AppendLine("<table class=""view""><tbody>")

                    Dim r() As cemfuDataSet.NormaRow = _
                        ds.Norma.Select(" Tipo <> 'CKL' ", " CI ASC ")

                    For Each n As cemfuDataSet.NormaRow In r
                        sb.AppendLine("<tr>")
                        sb.AppendFormat("<td style=""width: 30%;"">{0}</td>", _
                            If(n.IsCINull, String.Empty, n.CI))
                        sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", _
                            If(n.IsAreaNull, String.Empty, n.Area))
                        sb.AppendFormat("<td style=""width: 50%;"">{0}</td>", _
                            If(n.IsDSNull, String.Empty, n.DS))
                        sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", _
                            CreateURL("Norma", n.GUID, enTipoFinestraLink.Documento), "Apri")
                        sb.AppendLine("</tr>")
                    Next
                    sb.AppendLine("</tbody></table>")
                Else
                    'Nessun output
                    sb.AppendLine( _
                     String.Concat("<p>", BaseApp.GetString("Nessuna norma presente."), "</p>"))
                End If

            Case enHomeMenu.Amministrazione

                sb.AppendLine( _
                    String.Concat("<h2>", BaseApp.GetString("Operazioni di amministrazione"), "</h2>"))
                sb.AppendLine("<ul>")
                ' Norms, check lists and users open as manager windows (Gestione). Hazards, signs
                ' and sections open as documents with an empty GUID, which Navigate forwards to
                ' OnOpenDOC.
                sb.AppendFormat(String.Concat("<li><a href=""{0}"">", BaseApp.GetString("Gestione norme"), "</a>"), CreateURL("Norma", Guid.Empty, enTipoFinestraLink.Gestione))
                sb.AppendLine("</li>")
                sb.AppendFormat(String.Concat("<li><a href=""{0}"">", BaseApp.GetString("Gestione check list"), "</a>"), CreateURL("CheckList", Guid.Empty, enTipoFinestraLink.Gestione))
                sb.AppendLine("</li>")
                sb.AppendFormat(String.Concat("<li><a href=""{0}"">", BaseApp.GetString("Gestione pericoli"), "</a>"), CreateURL("norPericolo", Guid.Empty, enTipoFinestraLink.Documento))
                sb.AppendLine("</li>")
                sb.AppendFormat(String.Concat("<li><a href=""{0}"">", BaseApp.GetString("Gestione segnaletica"), "</a>"), CreateURL("norCartello", Guid.Empty, enTipoFinestraLink.Documento))
                sb.AppendLine("</li>")
                sb.AppendFormat(String.Concat("<li><a href=""{0}"">", BaseApp.GetString("Gestione sezioni"), "</a>"), CreateURL("FascicoloTecnico", Guid.Empty, enTipoFinestraLink.Documento))
                sb.AppendLine("</li>")
                sb.AppendFormat(String.Concat("<li><a href=""{0}"">", BaseApp.GetString("Gestione utenti"), "</a>"), CreateURL("Utente", Guid.Empty, enTipoFinestraLink.Gestione))
                sb.AppendLine("</li>")
                sb.AppendLine("</ul>")

            Case enHomeMenu.Store
                Dim sJSON As String

                ' A visit with an empty sLoadedStore generates the store from the first
                ' JSONStrings key. sLoadedStore is filled only with the notice below or by the
                ' background loader, so until then every visit generates the store again.
                sJSON = If(String.IsNullOrEmpty(sLoadedStore), priGeneraHTMLStore("iTunes"), sLoadedStore)

                ' An empty result means fewer than two products, a failed download or a missing
                ' key. The notice is cached and boLoadedStore is set, so no background refresh is
                ' scheduled afterwards.
                If String.IsNullOrEmpty(sJSON) Then
                    sLoadedStore = String.Concat("<h2>", BaseApp.GetString("Avviso"), "</h2>", _
                                                 BaseApp.GetString("Non ci sono ancora prodotti Jallavik disponibili sullo Store della tua regione."))
                    sb.AppendLine(sLoadedStore)
                    boLoadedStore = True
                Else
                    sb.AppendLine(sJSON)

                    ' On a successful generation before loading completes, the markup carries
                    ' class autorefresh, because priGeneraHTMLStore adds it while boLoadedStore is
                    ' False. The loader below is registered under content.store, the key that div
                    ' receives in GoToPage, so GoToPage starts it after saving the page.
                    If Not boLoadedStore Then
                        'Se non caricato per la prima volta, ritorno avvio caricamento background
                        Dim t As New Threading.ThreadStart( _
                            Sub()
                                ' Set first, so the regenerated markup has no autorefresh class
                                ' and later page builds do not schedule this loader again.
                                boLoadedStore = True
                                Try
                                    ' The second JSONStrings key is used here. An empty result
                                    ' leaves the displayed store as it was and also leaves
                                    ' sLoadedStore empty, so the next visit generates again.
                                    sLoadedStore = priGeneraHTMLStore("iTunes.Updated")
                                    'Aggiorno il contenuto attuale
                                    Dim nD As DHtmlElement = FavouriteNodes("content.store")

                                    If Not nD Is Nothing AndAlso Not String.IsNullOrEmpty(sLoadedStore) Then
                                        Dim cN As DHtmlNodeCollection = FastParser(sLoadedStore)

                                        If Not cN Is Nothing AndAlso cN.Count > 0 AndAlso TypeOf (cN(0)) Is DHtmlElement Then
                                            Dim nNew As DHtmlElement = cN(0)
                                            Dim i As Integer

                                            ' The new div is inserted at the old div's position in
                                            ' its parent, and the old one, now one place later, is
                                            ' removed. The favourite key is then moved to the new
                                            ' node.
                                            i = nD.Parent.Nodes.IndexOf(nD)
                                            If i > 0 Then

                                                nD.Parent.Nodes.Insert(i, nNew)
                                                nD.Parent.Nodes.RemoveAt(i + 1)

                                                FavouriteNodes("content.store") = nNew
                                            End If
                                        End If

                                        OnRefreshNode("store")
                                    End If

                                Catch ex As Exception

                                End Try
                            End Sub)

                        ' Registration only: the delegate runs when GoToPage finds the autorefresh
                        ' class on content.store.
                        Me.BackgroundLoaderDelegate("content.store") = t
                    End If
                End If

            ' News has three states. Finished text is shown as is. A stored error is consumed and
            ' thrown, so GoToPage shows it once and the next visit retries. Otherwise a loading
            ' message is shown, and the fetch starts if no thread exists yet.
            Case enHomeMenu.News
                'Controllo se gia' caricata
                If sLoadedNews <> String.Empty Then
                    sb.AppendLine(sLoadedNews)

                ElseIf exLoadedNews IsNot Nothing Then
                    'Recupero fallito: l'errore va alla pagina, la visita successiva riprova
                    Dim ex As Exception = exLoadedNews
                    ' Cleared before throwing, so only one page build shows the error.
                    ' thrBackgroundNews is already Nothing after a failure, so the next visit
                    ' starts a new fetch.
                    exLoadedNews = Nothing
                    Throw ex

                Else
                    'Metto una scritta sullo schermo e attivo la lettura del feed RSS
                    'in background facendo un reinvio.
                    sb.Append("<h2>")
                    sb.Append(BaseApp.GetString("Caricamento in corso..."))
                    sb.AppendLine("</h2><p>")
                    sb.Append(BaseApp.GetString("Attendi mentre il sistema carica le news da Internet"))
                    sb.AppendLine("</p>")
                    sb.Append("<p><img src=""img/loader01.gif"" width=""220"" height=""19"" alt=""progressbar"" /></p>")

                    ' At most one fetch thread is created at a time. After a success the reference
                    ' is kept, so no second fetch starts and sLoadedNews is reused for the life of
                    ' this object.
                    If thrBackgroundNews Is Nothing Then
                        thrBackgroundNews = _
                            New System.Threading.Thread( _
                                    New System.Threading.ThreadStart(AddressOf Me.priGeneraHTMLNews))
                        thrBackgroundNews.IsBackground = True
                        thrBackgroundNews.Name = "BackgroundNews"
                        thrBackgroundNews.Start()
                    End If
                End If

            Case enHomeMenu.LinkEsterni
                sb.AppendLine( _
                    String.Concat("<h2>", BaseApp.GetString("Collegamenti esterni"), "</h2>"))

                ' The external links page is fixed HTML. Machine mode reuses it through
                ' priGeneraHTMLPaginaMacchina.
                sb.AppendLine("<a href=""http://www.company-portal.example"">")
                sb.AppendLine("<b>www.company-portal.example</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>Safety & Environmental</i>")
                sb.AppendLine("<p>Il sito vetrina della nostra azienda ma anche un portale di contenuti in ambito di sicurezza e ambiente. ")
                sb.AppendLine("Numerosi documenti sono inseriti costantemente e resi scaricabili agli utenti.</p>")

                sb.AppendLine("<a href=""http://www.marking-portal.example"">")
                sb.AppendLine("<b>www.marking-portal.example</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>New Approach</i>")
                sb.AppendLine("<p>Sito tematico sulla marcatura CE che mette a disposizione servizi di approfondimento della problematica ")
                sb.AppendLine("legata alla marcatura CE e si rivolge a tutti coloro che vogliono insieme a noi scambiare le proprie conoscenze ")
                sb.AppendLine("sul tema legato alla sicurezza dei prodotti CE. Nel sito sono presenti aree di download dei nostri prodotti riservati agli utenti.</p>")

                sb.AppendLine("<a href=""http://www.support-portal.example"">")
                sb.AppendLine("<b>www.support-portal.example</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>Software support</i>")
                sb.AppendLine("<p>Sito tematico sul software da cui è possibile scaricare " & _
                               "aggiornamenti continui del programma e inerenti alla normativa vigente.</p>")

                sb.AppendLine("<a href=""http://www.eur-lex.europa.eu"">")
                sb.AppendLine("<b>www.eur-lex.europa.eu</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>EUR-Lex</i>")
                sb.AppendLine("<p>EUR-Lex offre un accesso gratuito al diritto dell'Unione europea e ad altri documenti dell'UE " & _
                              "considerati di dominio pubblico. Sul sito è possibile leggere informazioni sul diritto, sulle procedure legislative " & _
                              "e sulle istituzioni dell'UE. Si può accedere ad una selezione di nuovi documenti a partire dalla pagina iniziale " & _
                              "o percorrere le cartelle tematiche.</p>")

                sb.AppendLine("<a href=""http://www.newapproach.org"">")
                sb.AppendLine("<b>www.newapproach.org</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>New Approach</i>")
                sb.AppendLine("<p>The New Approach and European standardisation have contributed significantly to the development " & _
                              "of the Single Market. The success of the European standardisation system, in removing technical " & _
                              "barriers to trade, has played a vital role in ensuring the free movement of goods between Member States.</p>")

                sb.AppendLine("<a href=""http://www.cen.eu"">")
                sb.AppendLine("<b>www.cen.eu</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>European Committee for Standardisation</i>")
                sb.AppendLine("<p>CEN is a business facilitator in Europe, removing trade barriers for European industry and " & _
                              "consumers. Its mission is to foster the European economy in global trading, the welfare " & _
                              "of European citizens and the environment. " & _
                              "Through its services it provides a platform for the development of European Standards " & _
                              "and other technical specifications.</p>")

                sb.AppendLine("<a href=""http://www.cenelec.eu"">")
                sb.AppendLine("<b>www.cenelec.eu</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>European Committee for Electrotechnical Standardisation</i>")
                sb.AppendLine("<p>CENELEC prepare voluntary electrotechnical standards that help develop the Single European " & _
                              "Market/European Economic Area for electrical and electronic goods and services removing barriers to " & _
                              "trade, creating new markets and cutting compliance costs.</p>")

                sb.AppendLine("<a href=""http://www.etsi.org"">")
                sb.AppendLine("<b>www.etsi.org</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>European Telecommunications Standards Institute</i>")
                sb.AppendLine("<p>ETSI produces globally-applicable standards for Information and Communications Technologies (ICT), " & _
                              "including fixed, mobile, radio, converged, broadcast and internet technologies.</p>")

                sb.AppendLine("<a href=""http://www.ec.europa.eu/enterprise/newapproach/nando"">")
                sb.AppendLine("<b>www.ec.europa.eu/enterprise/newapproach/nando</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>Nando Information System - New Approach Notified and Designated Organisations</i>")
                sb.AppendLine("<p>Notification is an act where by a Member State informs the Commission and the other Member " & _
                              "States that a body, which fulfils the relevant requirements, has been designated to carry " & _
                              "out conformity assessment according to a directive. Notification of Notified Bodies and their " & _
                              "withdrawal are the responsibility of the notifying Member State.</p>")

                sb.AppendLine("<a href=""http://www.iso.org"">")
                sb.AppendLine("<b>www.iso.org</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>International Organization for Standardization</i>")
                sb.AppendLine("<p>ISO, <b>International Organization for Standardization</b>, is the world's largest developer and publisher of International " & _
                              "Standards.</p>")
                sb.AppendLine("<p>ISO is a network of the national standards institutes of 163 countries, one member per country, " & _
                              "with a Central Secretariat in Geneva, Switzerland, that coordinates the system.</p>")
                sb.AppendLine("<p>ISO is a non-governmental organization that forms a bridge between the public and private sectors. " & _
                              "On the one hand, many of its member institutes are part of the governmental structure of their " & _
                              "countries, or are mandated by their government. On the other hand, other members have their " & _
                              "roots uniquely in the private sector, having been set up by national partnerships of industry " & _
                              "associations.</p>")
                sb.AppendLine("<p>Therefore, ISO enables a consensus to be reached on solutions that meet both the requirements " & _
                              "of business and the broader needs of society.</p>")


                sb.AppendLine("<a href=""http://www.iec.ch"">")
                sb.AppendLine("<b>www.iec.ch</b><br>")
                sb.AppendLine("</a>")
                sb.AppendLine("<i>International Electrotechnical Commission</i>")
                sb.AppendLine("<p>The IEC, <b>International Electrotechnical Commission</b>, is the leading global organization " & _
                              "that publishes consensus-based International Standards and manages conformity assessment systems " & _
                              "for electric and electronic products, systems and services, collectively known as electrotechnology.</p>")

                sb.AppendLine("<p>IEC publications serve as a basis for national standardization and as references when drafting " & _
                              "international tenders and contracts.</p>")
                sb.AppendLine("<p>The International Electrotechnical Commission (IEC) members come from all around the world. While " & _
                              "each member is different, they do have one thing in common: all of them represent the entire " & _
                              "range of electrotechnical interests in their country, companies and businesses, industry " & _
                              "associations, educational bodies, governmental and regulatory bodies, for example. All stakeholders " & _
                              "are brought together through the country's member National Committee.</p>")


            ' Any page number outside enHomeMenu gets the under-construction placeholder.
            Case Else
                'Default
                sb.AppendLine( _
                    "<h2>Pagina in costruzione</h2>")
                sb.AppendLine( _
                    "<p>Pagina in costruzione.</p>")
                sb.AppendLine( _
                    "<img src=""img/underc.gif"" width=""339"" height=""330"" alt=""In costruzione"" />")
        End Select

        ' b is True whenever the Select completes. Exceptions from fills or from the news rethrow
        ' leave before this line.
        b = True


        Return b
    End Function

    ''' <summary>
    ''' Builds the store section from a JSON product list. The JSONStrings row found by sKey
    ''' supplies either cached JSON in its DS column or a URL to download it from through the
    ''' configured proxy. Products of kind software and ebook go into two sections. The result is
    ''' one div with id store, or an empty string when fewer than two products were listed or
    ''' anything failed.
    ''' </summary>
    Private Function priGeneraHTMLStore(ByVal sKey As String) As String

        Dim sb As New System.Text.StringBuilder(1024)
        Dim boRet As Boolean = False

        Try

            sb.Append("<div id=""store"" ")
            ' While the store has not been loaded, the div carries class autorefresh, which makes
            ' GoToPage start the content.store loader.
            If Not boLoadedStore Then
                sb.Append(" class=""autorefresh"" ")
            End If
            sb.AppendLine(">")

            'Carico stringa JSON dalla string locale
            If BaseApp.Current.LocaleDataSet.Tables.Contains("JSONStrings") Then
                'Cerco chiave
                Dim dR As DataRow = BaseApp.Current.LocaleDataSet.Tables("JSONStrings").Rows.Find(sKey)
                Dim sJSON As String

                ' Rows.Find relies on the primary key of JSONStrings. A key with no row leaves
                ' boRet False, so an empty string is returned.
                If dR IsNot Nothing Then
                    'Cerco attuale valore di DS; se non 
                    sJSON = If(dR.IsNull("DS"), String.Empty, dR("DS").ToString.Trim)
                    ' Cached text in DS is trimmed and used as is. Only an empty or null DS
                    ' triggers the download from the row's URL column.
                    If String.IsNullOrEmpty(sJSON) Then
                        'Se non trovato nel database, prelevo da Internet
                        Dim wRequest As Net.WebRequest
                        Dim wResponse As Net.WebResponse
                        ' The request goes through the application's proxy, and the whole response
                        ' stream is read as the JSON text.
                        wRequest = System.Net.WebRequest.Create(dR("URL").ToString)
                        wRequest.Proxy = BaseApp.Current.MyProxy.GetProxy

                        'Get the response.
                        wResponse = wRequest.GetResponse()
                        Using reader As New IO.StreamReader(wResponse.GetResponseStream)
                            'Reperimento del testo sorgente
                            sJSON = reader.ReadToEnd
                        End Using
                    End If

                    Dim dicJSON As Dictionary(Of String, Object)
                    Dim iiPadsCount As Integer = 0
                    Dim iiBooksCount As Integer = 0

                    ' The parse result must be a JSON object whose results array holds one
                    ' dictionary per product. Entries in the array that are not dictionaries are
                    ' skipped.
                    dicJSON = TryCast(JSON.JSON.Instance.Parse(sJSON), Dictionary(Of String, Object))
                    If dicJSON IsNot Nothing AndAlso dicJSON.Count > 0 Then
                        Dim alResults As ArrayList = Nothing
                        If dicJSON.TryGetValue("results", alResults) Then
                            'Genero HTML dell'app
                            Dim sbiPads As New Text.StringBuilder("<h2>App Store</h2>Tutte le app di Jallavik per il tuo iPad o iPhone.")
                            Dim sbiBooks As New Text.StringBuilder("<h2>iBooks Store</h2>Raccolta di libri e materiale pubblicato da Jallavik e disponibile su iTunes Store.")
                            For Each o As Object In alResults
                                If TypeOf o Is Dictionary(Of String, Object) Then
                                    Dim mSubs As Dictionary(Of String, Object) = CType(o, Dictionary(Of String, Object))
                                    Dim sKind As String = String.Empty

                                    ' Kinds are compared in lower case. Any kind other than ebook
                                    ' or software is ignored and not counted.
                                    If mSubs.TryGetValue("kind", sKind) AndAlso _
                                        (sKind.ToLowerInvariant = "ebook" Or sKind.ToLowerInvariant = "software") Then
                                        'Elemento locale da aggiungere, prelevo dati
                                        Dim sbCurrent As Text.StringBuilder = Nothing
                                        If sKind.ToLowerInvariant = "software" Then
                                            sbCurrent = sbiPads
                                            iiPadsCount += 1
                                        Else
                                            sbCurrent = sbiBooks
                                            iiBooksCount += 1
                                        End If
                                        Dim sArtist As String = String.Empty
                                        Dim sPrice As String = String.Empty
                                        Dim fPrice As Single = 0
                                        Dim sDescription As String = String.Empty
                                        Dim dDate As Date = Nothing
                                        Dim sCurrency As String = String.Empty
                                        Dim sTrackName As String = String.Empty
                                        Dim sArtistViewUrl As String = String.Empty
                                        Dim sArtworkSmall As String = String.Empty
                                        Dim sArtworkMedium As String = String.Empty
                                        Dim sTrackViewUrl As String = String.Empty
                                        Dim sRating As String = String.Empty
                                        Dim fRating As Single = 0
                                        Dim iRatingCount As Integer = 0

                                        If Not mSubs.TryGetValue("artistName", sArtist) Then
                                            sArtist = String.Empty
                                        Else
                                            If sArtist = "Certfico S.r.l." Then
                                                sArtist = "Jallavik s.r.l."
                                            End If
                                        End If
                                        ' Missing price and rating values count as 0, and present
                                        ' values are converted to Single. A price of 0 later shows
                                        ' the free-download link, and a rating of 0 hides the
                                        ' rating line.
                                        If Not mSubs.TryGetValue("price", sPrice) Then
                                            fPrice = 0
                                        Else
                                            fPrice = sPrice
                                        End If
                                        If Not mSubs.TryGetValue("description", sDescription) Then
                                            sDescription = String.Empty
                                        End If
                                        ' A missing release date leaves Nothing, the default Date
                                        ' value, and the release line is then skipped.
                                        If Not mSubs.TryGetValue("releaseDate", dDate) Then
                                            dDate = Nothing
                                        End If
                                        If Not mSubs.TryGetValue("currency", sCurrency) Then
                                            sCurrency = String.Empty
                                        End If
                                        If Not mSubs.TryGetValue("trackName", sTrackName) Then
                                            sTrackName = String.Empty
                                        End If
                                        If Not mSubs.TryGetValue("artistViewUrl", sArtistViewUrl) Then
                                            sArtistViewUrl = String.Empty
                                        End If
                                        If Not mSubs.TryGetValue("artworkUrl60", sArtworkSmall) Then
                                            sArtworkSmall = String.Empty
                                        End If
                                        If Not mSubs.TryGetValue("artworkUrl100", sArtworkMedium) Then
                                            sArtworkMedium = String.Empty
                                        End If
                                        If Not mSubs.TryGetValue("trackViewUrl", sTrackViewUrl) Then
                                            sTrackViewUrl = String.Empty
                                        End If
                                        If Not mSubs.TryGetValue("averageUserRating", sRating) Then
                                            fRating = 0
                                        Else
                                            fRating = sRating
                                        End If
                                        If Not mSubs.TryGetValue("userRatingCount", iRatingCount) Then
                                            iRatingCount = 0
                                        End If

                                        'Troncamento descrizione
                                        If sDescription.Length > 255 Then
                                            ' Descriptions over 255 characters are cut to 255 and
                                            ' get an ellipsis; for example, 300 characters become
                                            ' 258.
                                            sDescription = sDescription.Substring(0, 255) & "..."
                                        End If

                                        'Testi e indirizzi resi come testo nell'HTML
                                        sTrackName = System.Net.WebUtility.HtmlEncode(sTrackName)
                                        ' Names and URLs are HTML-encoded before they are placed
                                        ' into attributes and text.
                                        sArtist = System.Net.WebUtility.HtmlEncode(sArtist)
                                        sCurrency = System.Net.WebUtility.HtmlEncode(sCurrency)
                                        sTrackViewUrl = System.Net.WebUtility.HtmlEncode(sTrackViewUrl)
                                        sArtistViewUrl = System.Net.WebUtility.HtmlEncode(sArtistViewUrl)
                                        sArtworkSmall = System.Net.WebUtility.HtmlEncode(sArtworkSmall)
                                        sArtworkMedium = System.Net.WebUtility.HtmlEncode(sArtworkMedium)

                                        'Inserisco componenti
                                        sbCurrent.Append("<h4>")
                                        sbCurrent.AppendFormat("<a href=""{0}"">{1}</a>", sTrackViewUrl, sTrackName)
                                        If Not String.IsNullOrEmpty(sArtist) Then
                                            sbCurrent.AppendFormat(" <a href=""{0}"">({1})</a> ", sArtistViewUrl, sArtist)
                                        End If
                                        sbCurrent.AppendLine("</h4>")
                                        sbCurrent.AppendLine("<div class=""width15 floatLeft leftColumn"">")
                                        'Disegno l'immagine solo se iPad
                                        If sKind.ToLowerInvariant = "software" Then
                                            ' Software uses the artworkUrl60 image and ebooks use
                                            ' the artworkUrl100 image, each wrapped in a link to
                                            ' the product page. No image is drawn when the chosen
                                            ' URL is empty.
                                            If Not String.IsNullOrEmpty(sArtworkSmall) Then
                                                sbCurrent.AppendFormat("<a href=""{0}""><p class=""alignRight""><img src=""{1}"" alt=""{2}"" /></p></a>", sTrackViewUrl, sArtworkSmall, sTrackName)
                                            End If
                                        Else
                                            If Not String.IsNullOrEmpty(sArtworkMedium) Then
                                                sbCurrent.AppendFormat("<a href=""{0}""><p class=""alignRight""><img src=""{1}"" alt=""{2}"" /></p></a>", sTrackViewUrl, sArtworkMedium, sTrackName)
                                            End If
                                        End If
                                        sbCurrent.AppendLine("</div>")
                                        sbCurrent.AppendLine("<div class=""width75 floatLeft"">")
                                        If Not String.IsNullOrEmpty(sDescription) Then
                                            'Pulisco stringa dei tag HTML
                                            sDescription = sDescription.Replace("<p>", String.Empty)
                                            ' Only the listed paragraph, bold and italic tags are
                                            ' removed, and both line-break forms become spaces,
                                            ' before the description is wrapped in an italic
                                            ' element.
                                            sDescription = sDescription.Replace("</p>", String.Empty)
                                            sDescription = sDescription.Replace("<b>", String.Empty)
                                            sDescription = sDescription.Replace("</b>", String.Empty)
                                            sDescription = sDescription.Replace("<i>", String.Empty)
                                            sDescription = sDescription.Replace("</i>", String.Empty)
                                            sDescription = sDescription.Replace("<br/>", " ")
                                            sDescription = sDescription.Replace("<br>", " ")
                                            sbCurrent.AppendFormat("<i>{0}</i><br>", sDescription)
                                        End If
                                        If fPrice > 0 Then
                                            ' A positive price shows the currency and the amount
                                            ' with at most two decimals; for example, 2.5 shows as
                                            ' 2.5 and 0.99 as 0.99. A zero or missing price shows
                                            ' the free-download link.
                                            sbCurrent.AppendFormat("<b><a href=""{0}"">{1} {2}</a></b><br>", sTrackViewUrl, sCurrency, fPrice.ToString("#0.##"))
                                        Else
                                            sbCurrent.AppendFormat("<b><a href=""{0}"">Download gratuito</a></b><br>", sTrackViewUrl)
                                        End If
                                        If Not dDate = Nothing Then
                                            sbCurrent.AppendFormat("<b>Pubblicato in data: </b>{0}<br>", dDate.ToString("dd/MM/yyyy"))
                                        End If
                                        ' A rating appears only from 4 stars up and with at least
                                        ' one rating, and the count is added from 30 ratings up.
                                        ' For example, 4.5 from 12 ratings shows 4.5 stars with no
                                        ' count.
                                        If iRatingCount > 0 AndAlso fRating >= 4 Then
                                            sbCurrent.AppendFormat("<b>Valutazione: </b>{0} stelle", fRating.ToString("#.#"))
                                            If iRatingCount >= 30 Then
                                                sbCurrent.AppendFormat(" ({0} recensioni)", iRatingCount.ToString)
                                            End If
                                            sbCurrent.AppendLine("<br>")
                                        End If
                                        sbCurrent.AppendLine("</div>")
                                        sbCurrent.AppendLine("<div class=""clear""></div>")
                                    End If
                                End If
                            Next
                            ' Each section is included only if it has at least one product, so a
                            ' store with only apps shows no book heading.
                            If iiPadsCount > 0 Then
                                sb.Append(sbiPads.ToString)
                            End If
                            If iiBooksCount > 0 Then
                                sb.Append(sbiBooks.ToString)
                            End If

                            ' At least two listed products are needed in total. One app and one
                            ' book pass, but a single app does not, and then the Finally block
                            ' empties the output.
                            boRet = iiPadsCount + iiBooksCount >= 2
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            boRet = False

        Finally
            ' On failure the partial markup is cleared, so callers get either an empty string or a
            ' closed store div.
            If Not boRet Then
                sb.Clear()
            Else
                sb.Append("</div>")
            End If
        End Try

        Return sb.ToString
    End Function


    ''' <summary>
    ''' Genera l'HTML con le news, da usare in background.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub priGeneraHTMLNews()

        ' Runs on the BackgroundNews thread. It reads the RSS channel, builds an index of numbered
        ' links followed by the full items, and publishes the result through sLoadedNews, or the
        ' error through exLoadedNews. Any exception from clRSSChannel lands in the Catch below.
        Dim sb As New System.Text.StringBuilder(1024)

        Try
            Dim sURL As String
            Dim oRss As clRSSChannel
            Dim alInfo As ArrayList
            Dim iItem As Integer
            Dim sbI As New System.Text.StringBuilder(1024)
            Dim sbD As New System.Text.StringBuilder(1024)

            'Indirizzo del feed RSS delle news
            sURL = "http://www.news-portal.example/rssnotizie.php"

            'Recupero il news feed
            oRss = New clRSSChannel(sURL)
            alInfo = oRss.GetChannelItems

            'Genero il testo HTML
            Dim c As clRSSItem
            ' Each item gets the number iItem, starting at 1, used both as the index link target
            ' #n and as the anchor name in its blockquote. Titles, links and descriptions are
            ' HTML-encoded, so markup inside a description shows as text.
            For Each c In alInfo
                'Genero l'indice
                iItem += 1
                sbI.AppendFormat("<li><a href=""#{0}"">{1}</a></li>", iItem, System.Net.WebUtility.HtmlEncode(c.Title))
                sbI.AppendLine()

                'Creo il div news 
                sbD.AppendLine("<blockquote class='rss'>")
                sbD.AppendFormat("<a name=""{0}""></a><h4>{1}</h4><p><a href=""{2}"">Vai al sito</a> - <a href=""#indice"">Indice</a></p>", iItem, System.Net.WebUtility.HtmlEncode(c.Title), System.Net.WebUtility.HtmlEncode(c.Link))
                sbD.AppendLine()
                sbD.AppendFormat("{0}", System.Net.WebUtility.HtmlEncode(c.Description))
                sbD.AppendLine("</blockquote>")
            Next
            ' The index comes first, with an anchor named indice that each item's Indice link
            ' points back to.
            sb.AppendLine("<a name=""indice""></a>")
            sb.AppendLine("<h2>Indice delle news</h2>")
            sb.AppendLine("<p>Fai click su una delle voci dell'indice per visualizzare la relativa notizia:</p>")
            sb.AppendLine("<ul>")
            sb.AppendLine(sbI.ToString)
            sb.AppendLine("</ul>")
            sb.AppendLine("<p>Il servizio è offerto dal sito www.news-portal.example. Per maggiori informazioni sulle news, fai click qui.</p>")
            ' These lines close the two column divs that GoToPage opened and open a second pair
            ' for the item texts, which GoToPage then closes; the page therefore shows two stacked
            ' blocks.
            sb.AppendLine("</div></div>")
            sb.AppendLine("<div class='width75 floatRight'>")
            sb.AppendLine("<div class='gradient'>")
            sb.AppendLine("<h2>Testo delle news</h2>")
            sb.AppendLine(sbD.ToString)

        Catch ex As Exception
            ' The error is kept for the next News page build, which throws it once.
            exLoadedNews = ex
            ' Clearing the reference lets a later visit start a new fetch. After a failure sb is
            ' still empty, so the Finally block leaves sLoadedNews empty and the error branch is
            ' taken. In both cases the page is rebuilt on the main form's thread, and only if News
            ' is still on display.
            thrBackgroundNews = Nothing
        Finally
            'Copio il contenuto per trasmetterlo all'istanziatore
            sLoadedNews = sb.ToString

            'Faccio un refresh “parziale” visto ho sottomano già i dati, sul thread della finestra
            'e solo se la pagina vista e' ancora News
            If clThreadSafeCalls.MainForm IsNot Nothing Then clThreadSafeCalls.MainForm.BeginInvoke(New MethodInvoker(Sub() If iPaginaVista = enHomeMenu.News Then GoToPage(enHomeMenu.News)))
        End Try
    End Sub

    ''' <summary>
    ''' Aggiornamento macchina
    ''' </summary>
    ''' <param name="iPagina">Pagina selezionata</param>
    ''' <returns>Boolean Selezione / Variazione</returns>
    ''' <remarks></remarks>
    Private Function priGeneraHTMLPaginaMacchina(ByVal sb As System.Text.StringBuilder, ByVal iPagina As absHomeGenerator.enHomeMacchina, ByVal ParamArray sPara() As String) As Boolean

        ' Appends one machine page to sb. Data comes from ds, loaded by SyncMacchine or, for the
        ' technical file, by a fill made here. A machine not found in ds gets a not-found heading.
        Dim b As Boolean = False

        Select Case iPagina
            Case enHomeMacchina.Home

                Dim rowM As cemfuDataSet.MacchinaRow

                ' FindByGUID searches only rows already in ds. Init's first page does not resync,
                ' so the machine must already be loaded for its data to show.
                rowM = ds.Macchina.FindByGUID(GUIDMacchina)

                If Not rowM Is Nothing Then

                    Dim s As String

                    'Rendo editabili i campi della macchina
                    sb.Append(String.Concat("<h2>", BaseApp.GetString("Dati tecnici della macchina"), "</h2>"))
                    sb.Append("<table class=""view""><tbody>")

                    ' Every field is one row of this two-column template. Most fields print an
                    ' empty value when null, while TipoProdotto is left out entirely.
                    s = "<tr><td style=""width: 30%""><b>{0}</b>:</td><td style=""width: 70%"">{1}</td></tr>"
                    With rowM
                        If Not .IsCINull Then
                            sb.AppendFormat(s, BaseApp.GetString("Nome"), .CI)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Nome"), String.Empty)
                        End If
                        If Not .IsTipoProdottoNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Prodotto"), .TipoProdotto)
                        End If
                        If Not .IsTipoNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Modello"), .Tipo)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Modello"), String.Empty)
                        End If
                        If Not .IsMatricolaNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Matricola"), .Matricola)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Matricola"), String.Empty)
                        End If
                        If Not .IsdtRevisioneNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Revisione"), .dtRevisione)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Revisione"), String.Empty)
                        End If
                        If Not .IsAnnoNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Anno di costruzione"), .Anno)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Anno di costruzione"), String.Empty)
                        End If
                        If Not .IsMarchioNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Marchio"), .Marchio)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Marchio"), String.Empty)
                        End If
                        If Not .IsUsoNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Uso previsto"), .Uso)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Uso previsto"), String.Empty)
                        End If
                        If Not .IsDSNull Then
                            sb.AppendFormat(s, BaseApp.GetString("Descrizione"), .DS)
                        Else
                            sb.AppendFormat(s, BaseApp.GetString("Descrizione"), String.Empty)
                        End If
                        If Not .IsGUIDDirettivaNull Then
                            ' Only the directive GUID that GlobalGUID returns for the first label
                            ' is told apart. Any other non-null directive GUID is shown with the
                            ' second label.
                            Select Case .GUIDDirettiva
                                Case BaseApp.Current.GlobalGUID("98/37/CE")
                                    sb.AppendFormat(s, "Direttiva", BaseApp.GetString("98/37/CE"))
                                Case Else
                                    sb.AppendFormat(s, "Direttiva", BaseApp.GetString("2006/42/CE"))
                            End Select
                        End If
                    End With

                    sb.Append("</tbody></table>")
                Else
                    'Se macchina nulla, porto link di ricerca
                    sb.Append(String.Concat("<h2>", BaseApp.GetString("Macchina non trovata"), "</h2>"))
                End If

            Case enHomeMacchina.NormeApplicate
                Dim rowM As cemfuDataSet.MacchinaRow
                Dim sT As String

                rowM = ds.Macchina.FindByGUID(GUIDMacchina)

                ' The selection link uses NonApplicabile, so Navigate opens the frmtoolnorme
                ' window through OnOpenWIN with this machine's GUID. The same link is embedded in
                ' the empty-list message.
                If Not rowM Is Nothing Then
                    'Editing link
                    sT = String.Format( _
                        String.Concat("<a href=""{0}"">", BaseApp.GetString("Seleziona norme..."), "</a>"), _
                            CreateURL("frmtoolnorme", GUIDMacchina, enTipoFinestraLink.NonApplicabile))

                    sb.AppendFormat( _
                        String.Concat("<h2>", BaseApp.GetString("Norme applicate per la macchina {0}"), "</h2>"), rowM.CI)

                    sb.Append(String.Concat("<p>", sT, "</p>"))
                    Dim rr() As cemfuDataSet.relMacchinaNormaRow
                    rr = rowM.GetrelMacchinaNormaRows
                    ' Each relation row is followed to its Norma row. Relations whose norm is not
                    ' in ds are skipped.
                    If Not rr Is Nothing AndAlso rr.Length > 0 Then
                        sb.Append("<table class=""view""><tbody>")
                        For Each rowR As cemfuDataSet.relMacchinaNormaRow In rr
                            Dim rn As cemfuDataSet.NormaRow
                            rn = rowR.NormaRow
                            If Not rn Is Nothing Then
                                sb.Append("<tr>")
                                sb.AppendFormat("<td style=""width: 30%;"">{0}</td>", _
                                    If(rn.IsCINull, String.Empty, rn.CI))
                                sb.AppendFormat("<td style=""width: 20%;"">{0}</td>", _
                                    If(rn.IsAreaNull, String.Empty, rn.Area))
                                sb.AppendFormat("<td style=""width: 50%;"">{0}</td>", _
                                    If(rn.IsDSNull, String.Empty, rn.DS))
                                sb.AppendFormat("<td style=""width: 32px;""><a href=""{0}"">{1}</a></td>", _
                                    CreateURL("Norma", rn.GUID, enTipoFinestraLink.Documento), "Apri")
                                sb.Append("</tr>")
                            End If
                        Next
                        sb.Append("</tbody></table>")
                    Else
                        'Se vuota
                        sb.AppendFormat( _
                        String.Concat("<p>", BaseApp.GetString("Nessuna norma selezionata. Fai click su '{0}' per aggiungere nuove norme."), "</p>"), _
                            sT)
                    End If
                Else
                    'Se macchina nulla, porto link di ricerca
                    sb.Append(String.Concat("<h2>", BaseApp.GetString("Macchina non trovata"), "</h2>"))
                End If

            Case enHomeMacchina.FascicoloTecnico
                sb.Append(String.Concat("<h2>", BaseApp.GetString("Indice del fascicolo tecnico"), "</h2>"))
                sb.AppendFormat(String.Concat("<p><a href=""{0}"">", BaseApp.GetString("Modifica"), "</a></p>"), _
                    CreateURL("FascicoloTecnico", GUIDMacchina, enTipoFinestraLink.Documento))

                ' This machine's technical file is filled into ds, together with Macchina and
                ' Statistiche, each time the page is shown.
                Dim qObj As IDataObject(Of DataSet) = factory.Create("FascicoloTecnico")

                'Eseguo la sincronizzazione del fascicolo tecnico, prelevando anche Statistiche
                Dim cmd As DataObjectCommand = _
                    New DataObjectCommand( _
                    "SyncFascicolo", GUIDMacchina, _
                    "FascicoloTecnico", "Macchina", "Statistiche")

                qObj.Fill(ds, cmd)

                'Reperimento informazioni
                If ds.FascicoloTecnico.Rows.Count > 0 Then
                    Dim hfound As Boolean = False
                    Dim iDX As Integer
                    Dim iSX As Integer
                    Dim sC As String
                    Dim sS As String
                    Dim sS2 As String
                    Dim iDX2 As Integer
                    Dim iSX2 As Integer
                    ' The rows describe a tree through left and right values (NodoSX, NodoDX): a
                    ' row has children when right minus left is greater than 1. The stack holds
                    ' the open ancestors, and the nesting comes out right only when rows arrive
                    ' ordered by left value.
                    Dim stack As New System.Collections.Generic.Stack(Of cemfuDataSet.FascicoloTecnicoRow)

                    sb.AppendLine("<ul> ")
                    For Each r As cemfuDataSet.FascicoloTecnicoRow In ds.FascicoloTecnico.Rows
                        'Stato H=Hidden
                        sS = If(r.IsStatoNull, String.Empty, r.Stato)
                        iDX = If(r.IsNodoDXNull, 0, r.NodoDX)
                        iSX = If(r.IsNodoSXNull, 0, r.NodoSX)

                        sC = If(r.IsCINull, String.Empty, r.CI.Trim)
                        ' The label is CI, then " - " and Titolo when both exist, then DS in
                        ' italics on a new line; for example, CI 1.2 with Titolo Scope gives "1.2
                        ' - Scope". Rows whose label ends up empty are skipped without touching
                        ' the stack.
                        If Not r.IsTitoloNull AndAlso Not String.IsNullOrEmpty(r.Titolo.Trim) Then
                            sC = If(String.IsNullOrEmpty(sC), r.Titolo, String.Concat(sC, " - ", r.Titolo))
                        End If

                        If Not r.IsDSNull AndAlso r.DS.Trim <> String.Empty Then
                            sC = String.Concat(sC, "<br><i>", r.DS, "</i>")
                        End If

                        'Genero solo se DS o Titolo non nullo
                        If Not String.IsNullOrEmpty(sC) Then
                            hfound = False
                            ' Worked example with rows A(1,6), B(2,3), C(4,5). A: the stack is
                            ' empty, so A is pushed, written, and opens a ul because 6-1>1. B:
                            ' 3<6, so B is pushed and written. C: 5>=3 pops B, a leaf with nothing
                            ' to close; then 5<6 pushes and writes C. The final loop sees C (a
                            ' leaf) and A, and closes A's ul.
                            Do
                                If stack.Count = 0 Then
                                    'Se vuoto, aggiungo senza discutere
                                    stack.Push(r)

                                    'Se GERARCHIASPECIALE non lo scrive
                                    If sS <> "HID" Then
                                        'Aggiungo elemento a lista
                                        sb.AppendFormat(" <li>{0}</li> ", sC)

                                        If iDX - iSX > 1 Then
                                            sb.AppendLine(" <ul> ")
                                        End If
                                    End If

                                    'Ho utilizzato la stringa
                                    hfound = True
                                Else
                                    'Se non vuoto, allora carico ultimo elemento
                                    Dim rr As cemfuDataSet.FascicoloTecnicoRow
                                    rr = stack.Peek()
                                    sS2 = If(rr.IsStatoNull, String.Empty, rr.Stato)
                                    iDX2 = If(rr.IsNodoDXNull, 0, rr.NodoDX)
                                    iSX2 = If(rr.IsNodoSXNull, 0, rr.NodoSX)

                                    'Controllo del nodo DX con confronto semplice
                                    If iDX >= iDX2 Then
                                        'Se minore allora aggiusto l'HTML e ripeto la comparazione
                                        stack.Pop()

                                        'Se GERARCHIASPECIALE non lo scrive
                                        If sS2 <> "HID" Then
                                            'Aggiungo elemento a lista
                                            If iDX2 - iSX2 > 1 Then
                                                sb.AppendLine(" </ul> ")
                                            End If
                                        End If

                                        'Non ho ancora utilizzato la stringa, popolo al prossimo giro
                                    Else
                                        'Se maggiore infilo in coda il mio elemento e ok
                                        If sS2 = "HID" Then
                                            ' A row under a hidden parent is marked HID in the
                                            ' DataRow itself, so its own children are hidden too.
                                            ' This change stays in ds after the page is built.
                                            r.Stato = "HID"
                                        End If
                                        ' Pushing makes this row the innermost open ancestor for
                                        ' the rows that follow. It is written only if neither it
                                        ' nor the previous top of the stack is HID.
                                        stack.Push(r)

                                        'Se GERARCHIASPECIALE non lo scrive
                                        If Not (sS2 = "HID") And Not (sS = "HID") Then
                                            'Aggiungo elemento a lista
                                            sb.AppendFormat(" <li>{0}</li> ", sC)

                                            If iDX - iSX > 1 Then
                                                sb.AppendLine(" <ul> ")
                                            End If
                                        End If

                                        'Fatto al secondo giro
                                        hfound = True

                                    End If

                                End If
                            Loop Until hfound
                        End If

                    Next

                    'Chiudo le liste dei nodi rimasti aperti
                    For Each r As cemfuDataSet.FascicoloTecnicoRow In stack
                        ' Enumerating a Stack runs from the top down, so the innermost open lists
                        ' close first. Only visible rows with children opened a ul.
                        If If(r.IsStatoNull, String.Empty, r.Stato) <> "HID" AndAlso If(r.IsNodoDXNull, 0, r.NodoDX) - If(r.IsNodoSXNull, 0, r.NodoSX) > 1 Then
                            sb.AppendLine(" </ul> ")
                        End If
                    Next
                    sb.AppendLine("</ul>")

                Else
                    sb.Append(BaseApp.GetString("Non è stato possibile generare l'indice del fascicolo tecnico."))
                End If

                sb.AppendLine("<p></p>")

            Case enHomeMacchina.Documentazione
                sb.Append("<h2>Elenco documentazione installata</h2>")
                sb.Append("Nessuna documentazione installata.")

            Case enHomeMacchina.Manutenzione
                sb.Append("<h2>Operazioni di manutenzione</h2>")
                sb.Append("Nessuna operazione di manutenzione programmata.")

            Case enHomeMacchina.StatoAvanzamento
                sb.Append("<h2>Stato avanzamento della macchina</h2>")
                sb.Append("Lo stato di avanzamento non è al momento disponibile.")

            Case enHomeMacchina.LinkEsterni
                ' LinkEsterni reuses the general external-links page.
                b = priGeneraHTMLPagina(sb, enHomeMenu.LinkEsterni, sPara)

            Case Else
                'Default
                sb.Append("<h2>Pagina in costruzione</h2>")
                sb.Append("<p>Pagina in costruzione.</p>")
                sb.Append("<img src=""img/underc.gif"" width=""339"" height=""330"" alt=""In costruzione"" />")
        End Select

        'Ritorno stato ok
        b = True

        Return b
    End Function

#Region " Report Search Results "

    ''' <summary>
    ''' Genera la lista degli indici che rappresentano le pagine
    ''' con le risposte alla ricerca.
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 8/4/2007    1.0.8   Utilizzo parserizzazione (i.e. veloce) dell'Html invece che escape 
    ''' 20/6/2007   1.4.111 Correggo errore cosmetico di link selezionato sbagliato
    ''' </history>
    Private Sub priGeneraElencoPagineRicerche()

        'Creo il widget HTML dinamico e lo aggiungo alle pagine
        Dim n As DHtmlNode
        ' Rebuilds the page list inside every element child of the pages node from ListSearchPages
        ' and SearchPageIndex. Any error is swallowed, and the list stays as far as it got.
        Dim e As DHtmlElement
        Dim pCount As Integer
        Dim boFirst As Boolean
        Dim colN As DHtmlNodeCollection

        Try
            For Each n In FavouriteNodes("pages").Nodes
                If TypeOf (n) Is DHtmlElement Then

                    e = n

                    '20/6/2007   1.4.111 Aggiungo sempre e pulisco graficamente
                    e.Nodes.Clear()

                    'Imposto il numero di pagine
                    pCount = ListSearchPages.Count
                    If pCount > 0 Then
                        'Muovo la stringa all interno del codice
                        Dim sb As New System.Text.StringBuilder("<h5>Pagine: ")

                        '20/6/2007   1.4.111 Reset dell'indicatore di selezione link
                        boFirst = True

                        Dim ii As Integer
                        For ii = 1 To pCount
                            ' The current page is plain text; the other pages are links whose
                            ' onclick sets SearchPageIndex through window.external and cancels
                            ' navigation. For example, three pages with index 1 give links for 1
                            ' and 3 (setting 0 and 2), a plain 2, and a closing full stop.
                            If ii - 1 = SearchPageIndex Then
                                sb.AppendFormat("{0}", ii)
                            Else
                                sb.AppendFormat("<a href=""#inizio"" onclick=""window.external.SearchPageIndex = {0};return false;"">{1}</a>", ii - 1, ii)
                            End If


                            If ii <> pCount Then
                                sb.Append(", ")
                            Else
                                sb.Append(".</h5>")
                            End If
                        Next

                        colN = parHTML.Parse(sb.ToString)
                        For Each n2 As DHtmlNode In colN
                            e.Nodes.Add(n2)
                        Next
                    End If

                End If
            Next
            ' Raised even when there are no pages, in which case the node is left empty.
            OnRefreshNode("pages")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Recupera l'ID dell'attivita' corrente.
    ''' </summary>
    ''' <param name="gGUIDScheda">Guid della scheda di attivita'.</param>
    ''' <returns>Il GUID del documento padre della scheda, oppure Guid.Empty.</returns>
    Private Function priGetASGUID(ByVal gGUIDScheda As Guid) As Guid

        ' Returns the GUIDP_DOC of the scheda row, loading that one row into ds when it is
        ' missing; ClearBeforeFill False keeps the rows already loaded. Any failure gives
        ' Guid.Empty.
        Dim g As Guid = Guid.Empty
        Dim rS As cemfuDataSet.docFTASSchedaRow

        Try
            rS = ds.docFTASScheda.FindByGUID(gGUIDScheda)
            If rS Is Nothing Then
                Dim qObj As IDataObject(Of DataSet) = factory.Create("docFTASScheda")
                Dim cmd As DataObjectCommand = _
                    New DataObjectCommand( _
                    "GetScheda", gGUIDScheda, _
                    "docFTASScheda", "Statistiche")
                cmd.LoadParameters("docFTASScheda").ClearBeforeFill = False
                qObj.Fill(ds, cmd)

                rS = ds.docFTASScheda.FindByGUID(gGUIDScheda)
                If rS IsNot Nothing Then
                    g = rS.GUIDP_DOC
                End If

            Else
                g = rS.GUIDP_DOC
            End If

        Catch ex As Exception
        End Try

        Return g
    End Function

    ''' <summary>
    ''' Dato un nodo corrente e il suo eventuele parent, fa un accodamento
    ''' con la key dei nodi contenente ID vanno ad alimentare una child
    ''' della collection FastRefNodes, elenando i componenti del FastRefNodes con le proprieta'
    ''' di ClassAttr e ClassName.
    ''' </summary>
    ''' <param name="sParentKey">Stringa contentente la chiave indicizzata da usare.
    ''' Se vuoto, fa il prefisso con 'content' e aggiunge il nodo al nodo 'content'.</param>
    ''' <param name="colNodi">Collezione di nodi da aggiungere.</param>
    ''' <remarks>Per motivi di velocita', lavora a partire dalla lista di Div e popola
    ''' la collection delle chiavi (nFavouriteNodes).</remarks>
    Private Sub priRecursiveAddToFavourites(ByVal colNodi As DHtmlNodeCollection, ByVal sParentKey As String, ByRef dicRitorno As Dictionary(Of String, String))

        Dim n As DHtmlNode
        Dim e As DHtmlElement
        Dim sId As String
        Dim sKey As String

        For Each n In colNodi
            ' Only nodes at the top level, where sParentKey is empty, are attached to 'content'.
            ' Deeper nodes stay inside their parents and are only indexed.
            If String.IsNullOrEmpty(sParentKey) Then
                FavouriteNodes("content").Nodes.Add(n)
            End If
            If TypeOf (n) Is DHtmlElement Then
                e = CType(n, DHtmlElement)
                If e.Attributes.HasAttribute("id") Then
                    sId = e.Attributes("id").Value
                    ' Keys chain the parent key and the id. An element with id store under divs
                    ' without ids gets content.store, and an id x inside it gets content.store.x.
                    ' On duplicate keys FavouriteNodes keeps the last node, while dicKV keeps the
                    ' first class seen.
                    sKey = String.Concat(If(String.IsNullOrEmpty(sParentKey), "content", sParentKey), ".", sId)
                    FavouriteNodes(sKey) = e

                    If Not dicRitorno.ContainsKey(sKey) Then
                        If e.Attributes.HasAttribute("class") Then
                            dicRitorno.Add(sKey, e.Attributes("class").Value)
                        Else
                            dicRitorno.Add(sKey, String.Empty)
                        End If
                    End If

                    'Richiamo di ricorrsione in avanti
                    priRecursiveAddToFavourites(e.Nodes, sKey, dicRitorno)
                Else
                    'Possibile issue che due div di definizione non vadano ricordati. 
                    'In tal caso collezionarli in chiave LastDiv con indice.
                    priRecursiveAddToFavourites(e.Nodes, If(String.IsNullOrEmpty(sParentKey), "content", sParentKey), dicRitorno)
                End If
            End If
        Next
    End Sub

#End Region

#End Region

#Region " Private events for Reporter "

    ''' <summary>
    ''' Writes the engine's status text into the first text node of each element inside the status
    ''' node, then raises the refresh for that node. Errors are swallowed.
    ''' </summary>
    Private Sub cEngine_eChangeStatus(ByVal sStatus As String)
        Try
            Dim nD As DHtmlNode
            Dim e As DHtmlElement
            Dim t As DHtmlText

            For Each nD In FavouriteNodes("status").Nodes
                If TypeOf (nD) Is DHtmlElement Then
                    e = nD
                    'Cambio testo del tag
                    If e.Nodes.Count > 0 AndAlso TypeOf (e.Nodes(0)) Is DHtmlText Then
                        t = e.Nodes(0)
                        t.Text = sStatus
                    End If
                End If
            Next
            OnRefreshNode("status")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Aggiunge una risposta alla ricerca contentuta in iResponse alla coda delle risposte.
    ''' </summary>
    ''' <param name="rowResult"></param>
    ''' <remarks>Le risposte alla ricerca sono contentute nella prima DataTable del
    ''' dataset e derivano dall'oggetto docRicerca del ciclo di vita del database.
    ''' La stringa e' nel formato html aprendo la quale si apre il documento vero e proprio.
    ''' La sottoroutine e' da attivare in modalita' Thread Safe.
    ''' </remarks>
    ''' <history>
    ''' 20/6/2007   1.4.111 Correggo errore cosmetico di link selezionato sbagliato
    ''' </history>
    Private Sub cEngine_eAppendResult(ByVal rowResult As DataRow)

        Dim gGUID As Guid
        Dim i As Integer
        Dim sRet As String = String.Empty
        Dim sUrl As String
        Dim sTab As String

        ' The result number is the engine table's current row count, so results are numbered 1, 2,
        ' 3 in arrival order, provided each row is already in ResultsTable when the event is
        ' raised.
        i = cEngine.ResultsTable.Rows.Count
        gGUID = CType(rowResult.Item("Chiave"), Guid)

        'Inserisco il titolo, che rimanda al suo collegamento URL, escludendo funzioni di servizio
        sUrl = String.Empty

        sTab = rowResult("Tabella").ToString
        ' The source table decides the link. Managed records open a manager and machines open
        ' their home. Child records (technical file sections, manual data, scheda rows,
        ' requirements) open their parent document with the record as the selection. Blobs,
        ' external documents and unknown tables just jump to #inizio.
        Select Case sTab.ToLower
            Case "azienda", "progetto", "norma"
                'Gestione
                sUrl = CreateURL( _
                sTab, _
                gGUID, _
                enTipoFinestraLink.Gestione)
            Case "macchina"
                'Home
                sUrl = CreateURL( _
                sTab, _
                gGUID, _
                enTipoFinestraLink.Home)
            Case "fascicolotecnico"
                'Fascicolo Tecnico
                Dim gGUIDParent As Guid = CType(rowResult.Item("ChiaveParent"), Guid)

                'Uguale al caso di collegamento FascicoloTecnico nella homepage dinamica
                sUrl = CreateURL( _
                 "FascicoloTecnico", _
                 gGUIDParent, _
                 gGUID, _
                 enTipoFinestraLink.Documento)

            Case "docftmcdato"
                'Manuale Uso e Istruzioni

                Dim gGUIDP_DOC As Guid = CType(rowResult.Item("ChiaveParent"), Guid)

                'Uguale al caso di collegamento FascicoloTecnico nella homepage dinamica
                sUrl = _
                    CreateURL("docFTMC", gGUIDP_DOC, gGUID, enTipoFinestraLink.Documento)

            Case "docftasscheda"
                'HACCP Passaggio
                Dim gGUIDP_DOC As Guid = CType(rowResult.Item("ChiaveParent"), Guid)

                'Uguale al caso di collegamento FascicoloTecnico nella homepage dinamica
                sUrl = _
                    CreateURL("docFTAS", gGUIDP_DOC, gGUID, enTipoFinestraLink.Documento)

            Case "docftasschedavr"
                Dim gGUIDP_DOC As Guid = CType(rowResult.Item("ChiaveParent"), Guid)
                ' Rows of this table point at a scheda. priGetASGUID climbs one more level to the
                ' scheda's document, which becomes the main GUID, with the scheda as the
                ' selection.
                Dim gGUIDASCENARIO As Guid = priGetASGUID(gGUIDP_DOC)

                sUrl = _
                    CreateURL("docFTAS", _
                    gGUIDASCENARIO, _
                    gGUIDP_DOC, _
                    enTipoFinestraLink.Documento)

            Case "requisito"
                './Document/{GUID_DOC}/Section/{GUID_SEC}
                Dim gGUIDP_DOC As Guid = CType(rowResult.Item("ChiaveParent"), Guid)
                sUrl = CreateURL("Norma", gGUIDP_DOC, gGUID, enTipoFinestraLink.Documento)

            Case "frablob", "docftesterno"

                sUrl = "#inizio"

            Case "docftdc", "docftdf", "docftmc", "docftas"
                sUrl = CreateURL( _
                   sTab, _
                   gGUID, _
                   enTipoFinestraLink.Documento)
            ' Hazard and sign records open their document window with an empty parent GUID and the
            ' record as the selection.
            Case "norcartello", "norpericolo"
                sUrl = CreateURL( _
                    sTab, _
                    Guid.Empty, gGUID, _
                    enTipoFinestraLink.Documento)

            Case Else
                sUrl = "#inizio"
        End Select

        ' Each result is a div with id resultitem that holds its number, table description, code
        ' and an Apri link, followed by its DS text.
        sRet = String.Format( _
            "<div id=""resultitem""><h3>{0}) {1}: {2}</h3><p><a href=""{3}"">Apri</a> - <a href=""#inizio"">Inizio</a></p>", _
                    i, rowResult.Item("TabellaDS").ToString, rowResult("CI").ToString, sUrl)
        sRet &= String.Format("{0}</div><p></p>", rowResult("DS").ToString)

        ' A counter of 0, including the wrap at RESULTS_PER_PAGE, starts a new page and rebuilds
        ' the page list. Otherwise the result is appended to the last page's HTML.
        If ResultsInPage = 0 Then
            ListSearchPages.Add(sRet)
            priGeneraElencoPagineRicerche()
        Else
            Dim sTemp As String
            'Aggiungo le risposte alla pagina dello schermo
            sTemp = ListSearchPages(ListSearchPages.Count - 1)
            sTemp &= sRet
            ListSearchPages(ListSearchPages.Count - 1) = sTemp
        End If

        ' While only one page exists, each result then re-renders page 0 through SearchPageIndex,
        ' so the first page fills as results arrive. Results on later pages only update the stored
        ' HTML until that page is selected.
        ResultsInPage += 1

        'Modifica 3.0.2001: Forzo visualizzazione di prima pagina
        If ListSearchPages.Count = 1 Then SearchPageIndex = 0

    End Sub

    ''' <summary>
    ''' Sostituisce il testo del comando nella Home page
    ''' </summary>
    ''' <remarks>Quando finisce il thread di ricerca, bisogna riattivare la routine.</remarks>
    Private Sub cEngine_eRunningChanged()

        Try
            ' Turns the first main-menu anchor and the first bottom-menu anchor into a stop or
            ' start control, depending on whether the engine is running. The href uses ctrl.cem,
            ' which Navigate handles, and the tooltip and visible text change with it.
            Dim sComando As String = If(cEngine.Running, "stop", "start")
            Dim sPopUpComando As String = If(cEngine.Running, BaseApp.GetString("Interrompe la ricerca"), BaseApp.GetString("Riavvia la ricerca"))
            Dim nD As DHtmlElement

            nD = FavouriteNodes("class0top")
            nD.Attributes("href").Value = (String.Concat("http://ctrl.cem/", sComando))
            nD.Attributes("title").Value = sPopUpComando
            If nD.Nodes.Count > 0 AndAlso TypeOf (nD.Nodes(0)) Is DHtmlText Then
                Dim t As DHtmlText = nD.Nodes(0)
                t.Text = sComando
            End If

            nD = FavouriteNodes("class0bottom")
            nD.Attributes("href").Value = (String.Concat("http://ctrl.cem/", sComando))
            nD.Attributes("title").Value = sPopUpComando
            If nD.Nodes.Count > 0 AndAlso TypeOf (nD.Nodes(0)) Is DHtmlText Then
                Dim t As DHtmlText = nD.Nodes(0)
                t.Text = sComando
            End If

            ' Both menus are refreshed. Any exception above is swallowed and can leave the menus
            ' partly updated.
            OnRefreshNode("mainmenu")
            OnRefreshNode("bottommenu")
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
