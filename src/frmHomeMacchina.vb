' Shows a machine's home pages in an embedded web browser and offers print, preview and export of
' reports for the page being shown. The constructor picks a page generator and builds three report
' managers, one for each page number 0 to 2. Load then syncs the generator and either navigates to
' its file or shows its inline HTML. The generator raises events that open forms or tree nodes,
' show the standards dialog, or report the current page. The page-change event selects the active
' report manager and turns the report commands on or off. Each report command asks for a report
' name, filters the data for the technical-file report, and passes the generator's data source to
' the manager.
Imports Jallavik.Framework
Imports Jallavik.DataObjects
Imports Jallavik.Framework.PropertyHelper
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.UI.Reports
Imports Jallavik.Macchine.Core
Imports Jallavik.Macchine.Core.WinManager

Public Class frmHomeMacchina

  ''' <summary>
  ''' Created in the constructor, so GUID, GoToPage and the event handlers all depend on New having
  ''' run.
  ''' </summary>
  Private WithEvents htmGen As absHomeGenerator

  Protected rptManager As Framework.UI.Reports.absReportMan
  ''' <summary>
  ''' Indexed by page number: 0 home, 1 standards, 2 technical file; eRefresh copies one into
  ''' rptManager.
  ''' </summary>
  Private rptManList(2) As Framework.UI.Reports.absReportMan

  ''' <summary>
  ''' Each activation marks this form's machine node in the window tree, using the GUID held by the
  ''' generator.
  ''' </summary>
  Private Sub frmHomeMacchina_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    WinMan.Current.EnsureVisibleInTree("Macchina", Me.GUID, False, False)
  End Sub

  Private Sub frmHomeMacchina_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' Sync runs before Init, so Init and the first page work on the synced machines.
    htmGen.SyncMacchine()

    If htmGen.Init(Me.StartupPage) Then

      Me.webHome.AllowWebBrowserDrop = False
      Me.webHome.IsWebBrowserContextMenuEnabled = False
      Me.webHome.WebBrowserShortcutsEnabled = False
      Me.webHome.AllowNavigation = True

      ' Script in the loaded page calls into the generator, which answers by raising the events
      ' handled below.
      Me.webHome.ObjectForScripting = htmGen
      Me.webHome.ScriptErrorsSuppressed = True

      Me.webHome.Navigate(htmGen.TempFile)

    Else

      ' When Init fails, the generator's DocumentText is shown instead and the browser settings
      ' above stay unchanged.
      Me.webHome.DocumentText = htmGen.DocumentText
    End If

  End Sub

  ''' <summary>
  ''' The menu item and the toolbar button for each action share one branch, so both run the same
  ''' report method.
  ''' </summary>
  Protected Overridable Sub Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrExport.Click, tbrPrint.Click, tbrPrintPreview.Click, mnuFileExport.Click, mnuFilePrint.Click, mnuFilePrintPreview.Click
    If sender Is Me.mnuFileExport Or sender Is Me.tbrExport Then
      ExportMe()
    ElseIf sender Is Me.mnuFilePrint Or sender Is Me.tbrPrint Then
      PrintMe()
    ElseIf sender Is Me.mnuFilePrintPreview Or sender Is Me.tbrPrintPreview Then
      PrintPreview()
    End If

  End Sub

  Private Sub webHome_DocumentTitleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles webHome.DocumentTitleChanged

    ' With page title "Norme", the caption becomes the localized "Macchina" string, then " -
    ' Norme"; an empty title leaves only the localized string.
    If Me.webHome.DocumentTitle <> String.Empty Then
      Me.Text = BaseApp.GetString("Macchina") & " - " & Me.webHome.DocumentTitle
    Else
      Me.Text = BaseApp.GetString("Macchina")
    End If

    Me.TabText = Me.Text

  End Sub

  Private Sub webHome_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles webHome.Navigating

    ' Only file URLs (the local home page) and the blank page that DocumentText loads first load in
    ' this control. Any other link is cancelled and passed to htmGen, and if htmGen does not handle
    ' it the link opens in a new browser window.
    If Not (e.Url.IsFile) AndAlso e.Url.ToString <> "about:blank" Then
      e.Cancel = True

      If Not (Me.htmGen.Navigate(e.Url)) Then
        Me.webHome.Navigate(e.Url, True)
      End If

    End If

  End Sub

  Private Sub webHome_StatusTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles webHome.StatusTextChanged

    ' Mirrors the browser's status text into the "panInfo" indicator, such as a link target on
    ' hover.
    BaseApp.Current.EventMan.Indicate("panInfo", Me.webHome.StatusText)

  End Sub

  Private Sub htmGen_eOpenForm(ByVal sender As Object, ByVal e As Jallavik.Macchine.Core.WinManager.OpenFormEventArgs) Handles htmGen.eOpenForm
    WinMan.Current.Open(e)
  End Sub

  Private Sub htmGen_eOpenHome(ByVal sGUID As System.String) Handles htmGen.eOpenHome
    WinMan.Current.EnsureVisibleInTree("Macchina", New System.Guid(sGUID), True, True)
  End Sub

  ''' <summary>
  ''' Only "frmtoolnorme" is handled, in any letter case; any other name leaves iRitorno unchanged
  ''' for the generator.
  ''' </summary>
  Private Sub htmGen_eOpenWIN(ByVal sWIN As String, ByVal sGUID As String, ByRef ds As Jallavik.Macchine.Datasets.cemfuDataSet, ByRef iRitorno As System.Windows.Forms.DialogResult) Handles htmGen.eOpenWIN

    If sWIN.ToLower = "frmtoolnorme" Then

      Dim form As New Jallavik.Macchine.Core.frmToolNorme
      ' The generator's dataset is passed by reference, so the dialog edits the same data the
      ' pages show.
      form.dsCEM = ds
      form.MacchinaGUID = Me.GUID
      form.flDiscardChanges = False
      iRitorno = form.ShowDialog(Me)
      ' Only OK refreshes the machines and returns to page 1, so a cancelled edit leaves the
      ' current page as it is.
      If iRitorno = Windows.Forms.DialogResult.OK Then
        Me.htmGen.UpdateMacchine()
        Me.htmGen.GoToPage(1)
      End If

    End If

  End Sub

  Private Sub htmGen_eRefresh(ByVal iPageNumber As Integer) Handles htmGen.eRefresh

    ' Refreshes the browser first, then sets up reports for the page the generator reported.
    Me.webHome.Refresh()

    Dim boCan As Boolean = True
    Select Case iPageNumber
      Case 0, 2 'Home Macchina
        rptManager = rptManList(iPageNumber)
        boCan = True

      Case 1 'Home Norme

        Dim dsMacch As Jallavik.Macchine.Datasets.cemfuDataSet
        dsMacch = CType(Me.htmGen.DataSource, Jallavik.Macchine.Datasets.cemfuDataSet)

        ' The standards page has reports only when the machine has rows in relMacchinaNorma; with
        ' none, all six commands are disabled and rptManager keeps its previous manager.
        If dsMacch.relMacchinaNorma.Rows.Count > 0 Then
          rptManager = rptManList(iPageNumber)
          boCan = True
        Else
          boCan = False
        End If

      Case Else
        ' Any page number outside 0 to 2 also disables every report command.
        boCan = False
    End Select

    Me.tbrExport.Enabled = boCan
    Me.tbrPrint.Enabled = boCan
    Me.tbrPrintPreview.Enabled = boCan
    Me.mnuFileExport.Enabled = boCan
    Me.mnuFilePrint.Enabled = boCan
    Me.mnuFilePrintPreview.Enabled = boCan

  End Sub

  ''' <summary>
  ''' Stored in the generator, not in the form, so page script and the form always read the same
  ''' machine.
  ''' </summary>
  Public Overridable Property GUID() As System.Guid
    Get
      Return Me.htmGen.GUIDMacchina
    End Get
    Set(ByVal Value As System.Guid)
      Me.htmGen.GUIDMacchina = Value
    End Set
  End Property

  ''' <summary>
  ''' Read once in Load by Init, so it must be set before the form is shown.
  ''' </summary>
  Private iStartupPage As absHomeGenerator.enHomeMacchina = absHomeGenerator.enHomeMacchina.Home

  Public Overridable Property StartupPage() As absHomeGenerator.enHomeMacchina
    Get
      Return iStartupPage
    End Get
    Set(ByVal Value As absHomeGenerator.enHomeMacchina)
      iStartupPage = Value
    End Set
  End Property

  Public Function GoToPage(ByVal iPagina As absHomeGenerator.enHomeMacchina) As Boolean
    ' Short form with automatic refresh on and no page parameters.
    Return Me.GoToPage(iPagina, True)
  End Function

  Public Function GoToPage(ByVal iPagina As absHomeGenerator.enHomeMacchina, ByVal boAutoRefresh As Boolean, ByVal ParamArray sPara() As String) As Boolean
    Return Me.htmGen.GoToPage(iPagina, boAutoRefresh, sPara)
  End Function

#Region " Reports Management "

  Public Overridable Function PrintPreview() As Boolean
    Dim boReturn As Boolean = False

    If Not (Me.rptManager Is Nothing) Then

      ' An empty or null name from ChooseReport ends the call with False and nothing is printed.
      Dim sReportName As String = Me.rptManager.ChooseReport(Me)

      If Not (String.IsNullOrEmpty(sReportName)) AndAlso OnPrepareDataForReport(sReportName) Then
        Me.rptManager.NomeClasse = sReportName
        Me.rptManager.DataSetSource = Me.htmGen.DataSource
        boReturn = Me.rptManager.PrintPreview(Me)
      End If
    End If

    Return boReturn
  End Function

  Public Overridable Function PrintMe() As Boolean
    Dim boReturn As Boolean = False

    If Not (Me.rptManager Is Nothing) Then

      Dim sReportName As String = Me.rptManager.ChooseReport(Me)

      If Not (String.IsNullOrEmpty(sReportName)) AndAlso OnPrepareDataForReport(sReportName) Then
        Me.rptManager.NomeClasse = sReportName
        Me.rptManager.DataSetSource = Me.htmGen.DataSource
        boReturn = Me.rptManager.PrintReport
      End If
    End If

    Return boReturn
  End Function

  Public Overridable Function ExportMe() As Boolean
    Dim boReturn As Boolean = False

    If Not (Me.rptManager Is Nothing) Then
      Dim sReportName As String = Me.rptManager.ChooseReport(Me)

      If Not (String.IsNullOrEmpty(sReportName)) AndAlso OnPrepareDataForReport(sReportName) Then
        Me.rptManager.NomeClasse = sReportName
        Me.rptManager.DataSetSource = Me.htmGen.DataSource
        boReturn = Me.rptManager.ExportReport(Me)
      End If
    End If

    Return boReturn
  End Function

  ''' <summary>
  ''' Returns False only to abort the report. The method changes the manager only when the
  ''' technical-file manager is active; for other pages it returns True at once.
  ''' </summary>
  Protected Friend Function OnPrepareDataForReport(ByVal sReportClassName As String) As Boolean
    Dim boContinue As Boolean = True

    If Me.rptManager Is Me.rptManList(2) Then
      'REPORT FASCICOLO TECNICO

      'linguaggio
      If sReportClassName = "docFTI01.en" Or sReportClassName = "docFTx01.en" Or sReportClassName = "docFTSxx.en" Then
        ' The English variants are formatted through JallavikTranslateReport with the TextEN
        ' column of LocalReportX. Every other name switches custom formatting off, so an earlier
        ' setting does not carry over.
        Me.rptManager.CustomFormatEnabled = True
        Me.rptManager.ReportFormatMethod = "JallavikTranslateReport"
        Dim dt As DataTable = BaseApp.Current.LocaleDataSet.Tables("LocalReportX")
        Me.rptManager.SetReportMethodParameters(dt, "TextEN")
      Else
        Me.rptManager.CustomFormatEnabled = False
      End If

      ' "docFTx01" reports get no record filter; every other technical-file report is limited to
      ' the rows chosen below.
      If Not (sReportClassName.StartsWith("docFTx01")) Then
        'gestione Selection Formula
        '-------------------------------------------
        Dim dsMacchFT As Jallavik.Macchine.Datasets.cemfuDataSet
        dsMacchFT = CType(Me.htmGen.DataSource, Jallavik.Macchine.Datasets.cemfuDataSet)
        ' Filters come from markers in the report name: ".short" drops groups FT1 and FT2,
        ' ".custom" drops system nodes, ".cap" keeps only chapter nodes.
        Dim boFilterRev As Boolean = sReportClassName.Contains(".short")
        Dim boFilterLib As Boolean = sReportClassName.Contains(".custom")
        Dim boFilterCap As Boolean = sReportClassName.Contains(".cap")

        Dim record_formule As System.Text.StringBuilder = Nothing
        Dim rowFT As Jallavik.Macchine.Datasets.cemfuDataSet.FascicoloTecnicoRow
        For Each rowFT In dsMacchFT.FascicoloTecnico.Rows
          ' Rows whose Stato is "HID" never enter the filter.
          If Not rowFT.IsStatoNull AndAlso rowFT.Stato = "HID" Then
            'dipende dalla UI
            '-------------------------------------------
            'HID della nuova UI ad albero
          Else
            ' A node is built from the row's Tipo only to test the group and the node kind for the
            ' name filters.
            Dim nodo As New Jallavik.Macchine.Core.UI.Tree.clNodoFT
            If Not rowFT.IsTipoNull Then
              nodo.GroupName = rowFT.Tipo
            End If
            If boFilterRev AndAlso (nodo.GroupName = "FT1" Or nodo.GroupName = "FT2") Then
              Continue For
            End If
            If boFilterLib AndAlso nodo.IsSistema Then
              Continue For
            End If
            If boFilterCap AndAlso Not nodo.IsCapitolo Then
              Continue For
            End If
            ' The first match starts the builder and each later match is joined with " OR ". Rows
            ' a and b give " {FascicoloTecnico.GUID} = 'a'  OR  {FascicoloTecnico.GUID} = 'b' ".
            If record_formule Is Nothing Then
              record_formule = New System.Text.StringBuilder(1024)
            Else
              record_formule.Append(" OR ")
            End If
            record_formule.Append(" {FascicoloTecnico.GUID} = '")
            record_formule.Append(rowFT.GUID.ToString)
            record_formule.Append("' ")
          End If
        Next
        ' When no row passes the filters, event 12431 is raised; if Generate returns True the
        ' message is shown and the report is abandoned.
        If record_formule Is Nothing Then
          If BaseApp.Current.EventMan.Generate(12431) Then
            boContinue = False
            BaseApp.Current.EventMan.Display()
          End If
        Else
          Me.rptManager.RecordSelectionFormula = record_formule.ToString
        End If
        '-------------------------------------------

      End If

    End If

    Return boContinue
  End Function

#End Region

  ''' <summary>
  ''' Chooses the classic generator when the reported browser major version is below 6, and makes
  ''' the home-page report manager active until eRefresh picks another.
  ''' </summary>
  Sub New()
    InitializeComponent()

    If (BaseApp.Current.EventMan.IEVersion.Major < 6) Then
      htmGen = New clHomeGeneratorClassic
    Else
      htmGen = New clHomeGenerator
    End If

    Dim sLang As String = ""
    ' An empty localisation falls back to "it" for every report manager.
    If BaseApp.Localisation = String.Empty Then
      sLang = "it"
    Else
      sLang = BaseApp.Localisation
    End If

    rptManList(0) = New Jallavik.Macchine.Reports.clReportMan("HomeMacchina", sLang)
    rptManList(1) = New Jallavik.Macchine.Reports.clReportMan("HomeNorme", sLang)
    rptManList(2) = New Jallavik.Macchine.Reports.clReportMan("FascicoloTecnico", sLang)

    rptManager = rptManList(0)

  End Sub

End Class
