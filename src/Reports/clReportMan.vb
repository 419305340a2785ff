Imports Jallavik.Framework.UI.Reports

Namespace Reports

    ''' <summary>
    ''' Gestore dei report del programma: i report di ogni categoria, con il titolo in ogni lingua,
    ''' le tabelle e le colonne che stampano.
    ''' </summary>
    Public Class clReportMan
        Inherits absReportMan

        ' Categoria, NomeClasse, titolo italiano, titolo inglese, Tabella(Colonne); ...
        Private Shared ReadOnly sReport As String()() = {
            New String() {"HomeMacchina", "docMacchina", "Scheda della macchina", "Machine data sheet", "Macchina(CI, TipoProdotto, Tipo, Matricola, dtRevisione, Anno, Marchio, Uso, DS)"},
            New String() {"HomeNorme", "docMacchinaNorme", "Norme applicate alla macchina", "Standards applied to the machine", "Macchina(CI, Tipo); relMacchinaNorma(Norma.CI, Norma.Area, Norma.DS)"},
            New String() {"FascicoloTecnico", "docFTI01", "Indice del fascicolo tecnico", "Technical file index", "FascicoloTecnico(CI, Titolo)"},
            New String() {"FascicoloTecnico", "docFTI01.short", "Indice del fascicolo tecnico (ridotto)", "Technical file index (short)", "FascicoloTecnico(CI, Titolo)"},
            New String() {"FascicoloTecnico", "docFTI01.custom", "Indice delle sezioni personalizzate", "Custom sections index", "FascicoloTecnico(CI, Titolo)"},
            New String() {"FascicoloTecnico", "docFTI01.cap", "Indice dei capitoli", "Chapters index", "FascicoloTecnico(CI, Titolo)"},
            New String() {"FascicoloTecnico", "docFTI01.en", "Indice del fascicolo tecnico (inglese)", "Technical file index (English)", "FascicoloTecnico(CI, Titolo)"},
            New String() {"FascicoloTecnico", "docFTx01", "Fascicolo tecnico", "Technical file", "Macchina(CI, Tipo, Matricola); FascicoloTecnico(CI, Titolo, DS)"},
            New String() {"FascicoloTecnico", "docFTx01.en", "Fascicolo tecnico (inglese)", "Technical file (English)", "Macchina(CI, Tipo, Matricola); FascicoloTecnico(CI, Titolo, DS)"},
            New String() {"FascicoloTecnico", "docFTSxx", "Schede del fascicolo tecnico", "Technical file sheets", "FascicoloTecnico(CI, Titolo, DS)"},
            New String() {"FascicoloTecnico", "docFTSxx.en", "Schede del fascicolo tecnico (inglese)", "Technical file sheets (English)", "FascicoloTecnico(CI, Titolo, DS)"},
            New String() {"EventLog", "fraEventLog", "Registro eventi", "Event log", "fraEventLog(dtEvento, ID, Livello, DS, UtenteCI)"}}

        ''' <summary>
        ''' Category filter used by GetReports: an empty string keeps every report, and any other
        ''' value keeps only rows whose first field equals it.
        ''' </summary>
        Private sCategoria As String
        ''' <summary>
        ''' Language code: only "en" selects the English title, and any other value, including "it"
        ''' or an empty string, gives the Italian one.
        ''' </summary>
        Private sLingua As String

        ''' <summary>
        ''' Default instance with no category filter and Italian titles, so GetReports lists all
        ''' twelve reports of the table in Italian.
        ''' </summary>
        Public Sub New()
            Me.New(String.Empty, "it")
        End Sub

        ''' <summary>
        ''' Values are stored as given and not checked against the categories in the table, so an
        ''' unknown category yields an empty table rather than an error.
        ''' </summary>
        Public Sub New(ByVal sReportCategory As String, ByVal sLanguage As String)
            sCategoria = sReportCategory
            sLingua = sLanguage
        End Sub

        ''' <summary>
        ''' I report della categoria (tutti se la categoria e' vuota), col titolo nella lingua.
        ''' </summary>
        Protected Overrides Function GetReports() As DataTable
            ' A new table is built on each call with three String-typed columns; the category is
            ' not copied because the filter has already been applied.
            Dim dt As New DataTable("Report")
            dt.Columns.Add("NomeClasse")
            dt.Columns.Add("Titolo")
            dt.Columns.Add("Tabelle")
            For Each s As String() In sReport
                ' Example: category "FascicoloTecnico" keeps its nine rows (docFTI01 through
                ' docFTSxx.en) and drops HomeMacchina, HomeNorme and EventLog.
                If sCategoria = String.Empty OrElse s(0) = sCategoria Then
                    ' Rows.Add fills the columns by position: class name, then the title (index 3
                    ' for "en", otherwise index 2), then the table and column spec string
                    ' unchanged, e.g. "Macchina(CI, Tipo); relMacchinaNorma(Norma.CI, Norma.Area,
                    ' Norma.DS)" for docMacchinaNorme.
                    dt.Rows.Add(s(1), If(sLingua = "en", s(3), s(2)), s(4))
                End If
            Next
            Return dt
        End Function

    End Class

End Namespace
