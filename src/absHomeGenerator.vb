' Base class for home-page generators: it holds the HTML text being built, the machine identifier
' and a typed dataset, and leaves initialisation, page navigation, syncing, updating, URL
' navigation and reset to subclasses. Requests to refresh, to open windows, documents, property or
' management forms, or another home are raised as events, so the hosting UI decides what actually
' opens. Two of the events, eOpenForm and eAbortBackgroundThread, are kept in the shared
' EventHandlerList under string keys, and their protected raisers check that key before building
' arguments. Parsed HTML elements can be cached by key and read back as markup through the default
' indexer, and the parser is created on first use and then reused.
Imports System.ComponentModel
Imports DOL.DHtml.DHtmlParser
Imports DOL.DHtml.DHtmlParser.Tags
Imports DOL.DHtml.DHtmlParser.Node
Imports Jallavik.Framework.Data
Imports Jallavik.Macchine.Datasets
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

'-----------------------------------------------------------------------------------------------------------------------------------
'---------------------------------------------------- STANDARD COMUNI ----------------------------------------------------
'-----------------------------------------------------------------------------------------------------------------------------------

#Region "STANDARD BOX"

''' <summary>
''' Classe base per la generazione delle pagine Home.
''' </summary>
<ComVisible(True)> _
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public MustInherit Class absHomeGenerator

#Region "ENUMERATIVI"

    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Tipo di finestra da aprire
    ''' </summary>
    Public Enum enTipoFinestraLink
        ''' <summary>
        ''' NonApplicabile is the first member, so it has value 0 and is what an uninitialised field
        ''' of this enum holds.
        ''' </summary>
        NonApplicabile
        Proprieta
        Gestione
        Documento
        Home
    End Enum

    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Pagine Home della macchina
    ''' </summary>
    Public Enum enHomeMacchina
        ''' <summary>
        ''' Members take consecutive values from 0, so Home is 0 and LinkEsterni is 6.
        ''' </summary>
        Home
        NormeApplicate
        FascicoloTecnico
        Documentazione
        Manutenzione
        StatoAvanzamento
        LinkEsterni
    End Enum
    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Pagine Home del menu
    ''' </summary>
    Public Enum enHomeMenu
        ''' <summary>
        ''' Also numbered 0 to 6, and separate from enHomeMacchina even though both contain Home and
        ''' LinkEsterni, so their values must not be mixed up.
        ''' </summary>
        Home
        MacchineRecenti
        MacchineDaTerminare
        Normativa
        Amministrazione
        News
        LinkEsterni
    End Enum

#End Region

#Region "EVENTI"

    '-------------------------------------------------------------------------------------------------------------------------------
    Public ReadOnly Events As New System.ComponentModel.EventHandlerList

    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Controllo del Ref
    ''' </summary>
    Public Event eRefresh(ByVal iPageNumber As Integer)
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnRefresh(ByVal iPageNumber As Integer)
        ' This is an ordinary event, so RaiseEvent does nothing when no handler is attached; a
        ' subclass can override this to intercept the request before listeners see it.
        RaiseEvent eRefresh(iPageNumber)
    End Sub


    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Richiede di aggiornare un solo nodo
    ''' </summary>
    Public Event eRefreshNode(ByVal sNodeName As String)
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnRefreshNode(ByVal sNodeName As String)
        ' Listeners receive only the node name, so refreshing that one node is entirely up to
        ' them.
        RaiseEvent eRefreshNode(sNodeName)
    End Sub


    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Richiede di aprire una certa WIN
    ''' </summary>
    Public Event eOpenWIN(ByVal sWIN As String, ByVal sGUID As String, ByRef ds As Jallavik.Macchine.Datasets.cemfuDataSet, ByRef iRitorno As System.Windows.Forms.DialogResult)
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenWIN(ByVal sWIN As String, ByVal sGUID As String, ByRef ds As Jallavik.Macchine.Datasets.cemfuDataSet, ByRef iRitorno As System.Windows.Forms.DialogResult)
        ' ds and iRitorno are passed ByRef, so handlers can replace the dataset and set the dialog
        ' result, and the caller reads them after this returns; with several handlers, the values
        ' left by the last one win.
        RaiseEvent eOpenWIN(sWIN, sGUID, ds, iRitorno)
    End Sub


    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Richiede di aprire una certa Home
    ''' </summary>
    Public Event eOpenHome(ByVal sGUID As String)
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenHome(ByVal sGUID As String)
        RaiseEvent eOpenHome(sGUID)
    End Sub


    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, _
                                        ByVal gGUID As Guid, _
                                        ByVal dicPara As Dictionary(Of String, Object))
        ' Checking the stored delegate first avoids building OpenDocFormEventArgs when nobody
        ' listens; the custom RaiseEvent block would also skip a missing delegate.
        If Events.Item("eOpenForm") IsNot Nothing Then
            Dim eArg As New Core.WinManager.OpenDocFormEventArgs(sObject, gGUID)
            ' When no dictionary is given, Parameters keeps whatever the event-args constructor
            ' set.
            If dicPara IsNot Nothing Then eArg.Parameters = dicPara
            ' Handlers run synchronously on the calling thread before this method returns.
            RaiseEvent eOpenForm(Me, eArg)
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String)
        ' Shorthand overload: no GUID (Guid.Empty) and no parameters.
        OnOpenDOC(sObject, Guid.Empty, Nothing)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, _
                                        ByVal gGUID As Guid)
        ' Same as the full overload with no parameter dictionary.
        OnOpenDOC(sObject, gGUID, Nothing)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenDOC(ByVal sObject As String, _
                                        ByVal dicPara As Dictionary(Of String, Object))
        ' Same as the full overload with Guid.Empty as the GUID.
        OnOpenDOC(sObject, Guid.Empty, dicPara)
    End Sub


    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function OnOpenPRO(ByVal sObject As String, _
                                             ByVal gGUID As Guid, _
                                             ByVal dicPara As Dictionary(Of String, Object)) As System.Windows.Forms.DialogResult
        ' Same pattern as OnOpenDOC, but it builds OpenProFormEventArgs and returns the result the
        ' handlers stored in it.
        If Events.Item("eOpenForm") IsNot Nothing Then
            Dim eArg As New Core.WinManager.OpenProFormEventArgs(sObject, gGUID)
            If dicPara IsNot Nothing Then eArg.Parameters = dicPara
            RaiseEvent eOpenForm(Me, eArg)
            ' FormResult is read after every handler has run, so it reflects the last handler that
            ' wrote it.
            Return eArg.FormResult
        End If
        ' With no listener attached, the result is DialogResult.None and nothing is opened.
        Return DialogResult.None
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function OnOpenPRO(ByVal sObject As String) As System.Windows.Forms.DialogResult
        ' These overloads fill in Guid.Empty and/or Nothing and return the result of the full
        ' version unchanged.
        Return OnOpenPRO(sObject, Guid.Empty, Nothing)
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function OnOpenPRO(ByVal sObject As String, _
                                             ByVal dicPara As Dictionary(Of String, Object)) As System.Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, Guid.Empty, dicPara)
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function OnOpenPRO(ByVal sObject As String, _
                                             ByVal gGUID As Guid) As System.Windows.Forms.DialogResult
        Return OnOpenPRO(sObject, gGUID, Nothing)
    End Function


    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, _
                                        ByVal sObjectParent As String, _
                                        ByVal sFilter As String, _
                                        ByVal dicPara As Dictionary(Of String, Object))
        ' Management forms are identified by object, parent object and filter rather than by a
        ' GUID.
        If Events.Item("eOpenForm") IsNot Nothing Then
            Dim eArg As New Core.WinManager.OpenManFormEventArgs(sObject, sObjectParent, sFilter)
            If dicPara IsNot Nothing Then eArg.Parameters = dicPara
            RaiseEvent eOpenForm(Me, eArg)
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, _
                                        ByVal sObjectParent As String, _
                                        ByVal dicPara As Dictionary(Of String, Object))
        ' No filter: String.Empty is passed, not Nothing.
        OnOpenMAN(sObject, sObjectParent, String.Empty, dicPara)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, _
                                        ByVal sObjectParent As String)
        ' Neither filter nor parameters are given.
        OnOpenMAN(sObject, sObjectParent, String.Empty, Nothing)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Sub OnOpenMAN(ByVal sObject As String, _
                                        ByVal dicPara As Dictionary(Of String, Object))
        ' Both parent and filter become String.Empty, so a caller that passes only a dictionary
        ' gets an empty parent.
        OnOpenMAN(sObject, String.Empty, String.Empty, dicPara)
    End Sub


    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Apertura dei documenti da parte del gestore
    ''' </summary>
    Public Custom Event eOpenForm As Jallavik.Macchine.Core.WinManager.OpenFormEventHandler(Of Jallavik.Macchine.Core.WinManager.OpenFormEventArgs)
        AddHandler(ByVal value As Jallavik.Macchine.Core.WinManager.OpenFormEventHandler(Of Jallavik.Macchine.Core.WinManager.OpenFormEventArgs))
            ' Handlers are stored in the shared Events list under the key "eOpenForm", which the
            ' OnOpen* raisers look up by the same string.
            Dim e As Core.WinManager.OpenFormEventHandler(Of Core.WinManager.OpenFormEventArgs) = CType(Events.Item("eOpenForm"), Core.WinManager.OpenFormEventHandler(Of Core.WinManager.OpenFormEventArgs))
            ' The first subscriber is stored directly; later ones are combined into one multicast
            ' delegate and written back under the same key.
            If e Is Nothing Then
                Events.AddHandler("eOpenForm", value)
            Else
                Events.Item("eOpenForm") = [Delegate].Combine(e, value)
            End If
        End AddHandler
        RemoveHandler(ByVal value As Jallavik.Macchine.Core.WinManager.OpenFormEventHandler(Of Jallavik.Macchine.Core.WinManager.OpenFormEventArgs))
            ' The same key lookup as in AddHandler; a mismatch between the two key strings would
            ' leave handlers that can never be removed.
            Dim e As Core.WinManager.OpenFormEventHandler(Of Core.WinManager.OpenFormEventArgs) = CType(Events.Item("eOpenForm"), Core.WinManager.OpenFormEventHandler(Of Core.WinManager.OpenFormEventArgs))
            If e Is Nothing Then
                ' When nothing is stored, this call has nothing to remove and leaves the list
                ' unchanged.
                Events.RemoveHandler("eOpenForm", value)
            Else
                ' Delegate.Remove returns Nothing once the last handler goes, so the key then
                ' reads as Nothing and every raiser skips the event.
                Events.Item("eOpenForm") = [Delegate].Remove(e, value)
            End If
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As Jallavik.Macchine.Core.WinManager.OpenFormEventArgs)
            ' The multicast delegate is read fresh on each raise, so handlers added or removed
            ' between raises are taken into account.
            Dim g As Core.WinManager.OpenFormEventHandler(Of Core.WinManager.OpenFormEventArgs) = CType(Events.Item("eOpenForm"), Core.WinManager.OpenFormEventHandler(Of Core.WinManager.OpenFormEventArgs))
            If g IsNot Nothing Then
                g.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Function OnAbortBackgroundThread() As Boolean
        ' The result is True only when at least one handler is attached and Cancel is still False
        ' after all of them have run. For example, no handlers gives False, and two handlers that
        ' leave Cancel alone give True.
        If Events.Item("eAbortBackgroundThread") IsNot Nothing Then
            Dim e As New System.ComponentModel.CancelEventArgs
            e.Cancel = False
            RaiseEvent eAbortBackgroundThread(Me, e)
            ' Any handler can set Cancel to True to veto the abort, but a later handler can set it
            ' back to False.
            If e.Cancel Then Return False
            Return True
        End If
        ' False here means nobody was listening, which callers cannot tell apart from a vetoed
        ' abort.
        Return False
    End Function

    '-------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Permette di bloccare tutti i BackgroundThreads che sono attivi
    ''' </summary>
    Public Custom Event eAbortBackgroundThread As CancelEventHandler
        AddHandler(ByVal value As CancelEventHandler)
            ' Same storage pattern as eOpenForm, under the key "eAbortBackgroundThread" that
            ' OnAbortBackgroundThread checks.
            Dim e As CancelEventHandler = CType(Events.Item("eAbortBackgroundThread"), CancelEventHandler)
            If e Is Nothing Then
                Events.AddHandler("eAbortBackgroundThread", value)
            Else
                Events.Item("eAbortBackgroundThread") = [Delegate].Combine(e, value)
            End If
        End AddHandler
        RemoveHandler(ByVal value As CancelEventHandler)
            ' Removing the last handler leaves Nothing under the key, so OnAbortBackgroundThread
            ' then returns False.
            Dim e As CancelEventHandler = CType(Events.Item("eAbortBackgroundThread"), CancelEventHandler)
            If e Is Nothing Then
                Events.RemoveHandler("eAbortBackgroundThread", value)
            Else
                Events.Item("eAbortBackgroundThread") = [Delegate].Remove(e, value)
            End If
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            ' The handlers receive the same CancelEventArgs instance, so the caller can read
            ' Cancel after the invoke.
            Dim g As CancelEventHandler = CType(Events.Item("eAbortBackgroundThread"), CancelEventHandler)
            If g IsNot Nothing Then
                g.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

#End Region


#Region "PROPRIETA'"

    '-------------------------------------------------------------------------------------------------------------------------------
    Private sTempFile As String = String.Empty
    ''' <summary>
    ''' A stored path string with no validation; it starts as String.Empty.
    ''' </summary>
    Public Property TempFile() As String
        Get
            Return sTempFile
        End Get
        Set(ByVal Value As String)
            sTempFile = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------------------------------------------------------
    Public ReadOnly Property DocumentText() As String
        Get
            ' Subclasses build the page into sbDocumentText; until they create it, this returns a
            ' minimal empty document instead of Nothing.
            If sbDocumentText IsNot Nothing Then
                Return sbDocumentText.ToString
            End If
            Return "<HTML></HTML>"
        End Get
    End Property

    '-------------------------------------------------------------------------------------------------------------------------------
    Private gGUIDMacchina As Guid = Guid.Empty
    ''' <summary>
    ''' Overridable so a subclass can react when the machine changes; the base version only stores
    ''' the value, which starts as Guid.Empty.
    ''' </summary>
    Public Overridable Property GUIDMacchina() As Guid
        Get
            Return gGUIDMacchina
        End Get
        Set(ByVal value As Guid)
            gGUIDMacchina = value
        End Set
    End Property


    '-------------------------------------------------------------------------------------------------------------------------------
    Protected ds As New Datasets.cemfuDataSet
    ''' <summary>
    ''' Returns the same dataset instance held in ds, typed as the base DataSet, so changes made
    ''' through it are seen by the generator.
    ''' </summary>
    Public ReadOnly Property DataSource() As System.Data.DataSet
        Get
            Return ds
        End Get
    End Property

    '-------------------------------------------------------------------------------------------------------------------------------
    Protected sbDocumentText As System.Text.StringBuilder

    '-------------------------------------------------------------------------------------------------------------------------------
    Default Public ReadOnly Property NodesHTML(ByVal sKey As String) As String
        Get
            ' This is the default property, so generator("key") gives the cached element's HTML; a
            ' missing key and a key stored with Nothing both give String.Empty.
            Dim n As DOL.DHtml.DHtmlParser.Node.DHtmlElement = FavouriteNodes(sKey)
            If n IsNot Nothing Then Return n.HTML
            Return String.Empty
        End Get
    End Property

    '-------------------------------------------------------------------------------------------------------------------------------
    ' Contiene il parser di HTML per effettuare il replace dei caratteri funzionali al replace
    Private dParser As DOL.DHtml.DHtmlParser.DHtmlGeneralParser = Nothing
    ''' <summary>
    ''' One parser instance is created on the first call and reused for every later parse.
    ''' </summary>
    Protected Overridable Function FastParser(ByVal sHTML As String) As DOL.DHtml.DHtmlParser.DHtmlNodeCollection
        If dParser Is Nothing Then dParser = New DHtmlGeneralParser
        Return dParser.Parse(sHTML)
    End Function

    '-------------------------------------------------------------------------------------------------------------------------------
    Protected nFavouriteNodes As Dictionary(Of String, DOL.DHtml.DHtmlParser.Node.DHtmlElement)
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Overridable Property FavouriteNodes(ByVal sKey As String) As DOL.DHtml.DHtmlParser.Node.DHtmlElement
        Get
            ' The dictionary is created lazily by both the getter and the setter, so either can be
            ' called first.
            Dim n As DOL.DHtml.DHtmlParser.Node.DHtmlElement = Nothing
            If nFavouriteNodes Is Nothing Then
                nFavouriteNodes = New Dictionary(Of String, DOL.DHtml.DHtmlParser.Node.DHtmlElement)
            End If
            ' A missing key gives Nothing rather than an exception, but a Nothing key makes the
            ' Dictionary throw.
            If nFavouriteNodes.TryGetValue(sKey, n) = False Then Return Nothing
            Return n
        End Get
        Set(ByVal value As DOL.DHtml.DHtmlParser.Node.DHtmlElement)
            ' Setting a key overwrites any existing entry, so each key maps to at most one
            ' element.
            If nFavouriteNodes Is Nothing Then
                nFavouriteNodes = New Dictionary(Of String, DOL.DHtml.DHtmlParser.Node.DHtmlElement)
            End If
            ' Removing and then adding is equivalent to assigning through the dictionary's
            ' indexer; storing Nothing is allowed and then reads back as Nothing.
            If nFavouriteNodes.ContainsKey(sKey) Then nFavouriteNodes.Remove(sKey)
            nFavouriteNodes.Add(sKey, value)
        End Set
    End Property

#End Region

#Region "FUNZIONI"

    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Function Init(ByVal iStartupPage As Integer) As Boolean
    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Function Init() As Boolean
    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Function Init(ByVal cExternalEngine As absSearchEngine) As Boolean
    '-------------------------------------------------------------------------------------------------------------------------------
    Public Overridable Function GoToPage(ByVal iPagina As Integer) As Boolean
        ' Convenience overload: it always requests an automatic refresh and passes no extra string
        ' parameters.
        Return GoToPage(iPagina, True)
    End Function
    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Function GoToPage(ByVal iPagina As Integer, ByVal boAutoRefresh As Boolean, ByVal ParamArray sPara() As String) As Boolean
    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Function SyncMacchine() As Boolean
    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Function UpdateMacchine() As Boolean
    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Function Navigate(ByVal uURL As Uri) As Boolean
    '-------------------------------------------------------------------------------------------------------------------------------
    Public MustOverride Sub Reset()

#End Region

End Class

#End Region
