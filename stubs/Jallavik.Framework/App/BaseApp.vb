' Stand-in for the maker's framework (Jallavik.Framework.App.BaseApp): the application object.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Jallavik.Framework.Wasabi

Namespace Jallavik.Framework.App

    Partial Public Class BaseApp

        Private Shared mCurrent As BaseApp
        Private Shared mLocaleFolder As String
        Private Shared mLocaleDataSet As DataSet

        ''' <summary>
        ''' L'applicazione in esecuzione: il programma la crea all'avvio.
        ''' </summary>
        Public Shared ReadOnly Property Current() As BaseApp
            Get
                Return mCurrent
            End Get
        End Property

        Private mConnectionMan As ConnectionMan
        Private mEventMan As clEvent
        Private mThreadSafeCalls As clThreadSafeCalls
        Private mTasteSpicy As absTasteSpicy
        Private mGlobalGUID As New Dictionary(Of String, Guid)(StringComparer.OrdinalIgnoreCase)

        Public Event MustCloseCall(ByVal sender As Object, ByVal e As CancelEventArgs)

        ''' <summary>
        ''' Crea l'applicazione; sLocaleFolder è la cartella dei dati di lingua (Locale.it.xml, Locale.en.xml),
        ''' per difetto Resources\Locale accanto al programma.
        ''' </summary>
        Public Sub New(Optional ByVal sLocaleFolder As String = Nothing)
            mCurrent = Me
            mLocaleFolder = If(sLocaleFolder, Path.Combine(Application.StartupPath, "Resources", "Locale"))
            mLocaleDataSet = Nothing
            ' la lingua scelta vale dall'avvio anche per i testi delle finestre (le loro risorse per cultura)
            Globalization.CultureInfo.DefaultThreadCurrentUICulture = New Globalization.CultureInfo(If(String.IsNullOrEmpty(Localisation), "it", Localisation))
            Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.DefaultThreadCurrentUICulture
            mConnectionMan = New ConnectionMan()
            mEventMan = New clEvent()
            mThreadSafeCalls = New clThreadSafeCalls()
            mTasteSpicy = New clWasabiGUI()
        End Sub

        Public ReadOnly Property ConnectionMan() As ConnectionMan
            Get
                Return mConnectionMan
            End Get
        End Property

        Public ReadOnly Property EventMan() As clEvent
            Get
                Return mEventMan
            End Get
        End Property

        Public ReadOnly Property ThreadSafeCalls() As clThreadSafeCalls
            Get
                Return mThreadSafeCalls
            End Get
        End Property

        ''' <summary>
        ''' La licenza del prodotto (sostituto del server delle licenze: sempre dimostrativa).
        ''' </summary>
        Public ReadOnly Property TasteSpicy() As absTasteSpicy
            Get
                Return mTasteSpicy
            End Get
        End Property

#Region " Localizzazione "

        ''' <summary>
        ''' Lingua dell'interfaccia ("it" o "en"), conservata nelle impostazioni: vale dal prossimo avvio.
        ''' </summary>
        Public Shared Property Localisation() As String
            Get
                Return FrameworkSettings.Default.Localisation
            End Get
            Set(ByVal value As String)
                FrameworkSettings.Default.Localisation = value
                FrameworkSettings.Default.Save()
            End Set
        End Property

        ''' <summary>
        ''' I dati di lingua correnti (tabelle Stringhe, Messaggi, SearchTables, JSONStrings...).
        ''' </summary>
        Public ReadOnly Property LocaleDataSet() As DataSet
            Get
                Return priLocale()
            End Get
        End Property

        Private Shared Function priLocale() As DataSet
            If mLocaleDataSet Is Nothing Then
                Dim ds As New DataSet("Locale")
                Dim sLang As String = If(String.IsNullOrEmpty(Localisation), "it", Localisation)
                Dim sFile As String = Path.Combine(If(mLocaleFolder, ""), "Locale." & sLang & ".xml")
                If File.Exists(sFile) Then ds.ReadXml(sFile, XmlReadMode.ReadSchema)
                mLocaleDataSet = ds
            End If
            Return mLocaleDataSet
        End Function

        ''' <summary>
        ''' Traduce un testo italiano nella lingua corrente; senza traduzione rende il testo stesso.
        ''' </summary>
        Public Shared Function GetString(ByVal sText As String) As String
            If String.IsNullOrEmpty(sText) Then Return sText
            Dim dt As DataTable = priLocale().Tables("Stringhe")
            If dt IsNot Nothing AndAlso dt.PrimaryKey.Length > 0 Then
                Dim dr As DataRow = dt.Rows.Find(sText)
                If dr IsNot Nothing AndAlso Not dr.IsNull("Traduzione") Then Return dr("Traduzione").ToString()
            End If
            Return sText
        End Function

        Public Shared Function GetStringFormat(ByVal sFormat As String, ByVal ParamArray args() As Object) As String
            Return String.Format(GetString(sFormat), args)
        End Function

#End Region

#Region " Dati del programma "

        Public ReadOnly Property PublicName() As String
            Get
                Return Application.ProductName
            End Get
        End Property

        Public ReadOnly Property WindowsTitle() As String
            Get
                Dim v As New Version(Application.ProductVersion.Split("+"c, "-"c)(0))
                Return String.Format("{0} {1}.{2}", PublicName, v.Major, v.Minor)
            End Get
        End Property

        ''' <summary>
        ''' Il file della guida, sotto Resources\Help.
        ''' </summary>
        Public Shared ReadOnly Property HelpFile() As String
            Get
                Return Path.Combine(Application.StartupPath, "Resources", "Help", GetString("Guida.chm"))
            End Get
        End Property

        Public ReadOnly Property BackColor() As Color
            Get
                Return SystemColors.Control
            End Get
        End Property

        ''' <summary>
        ''' Versione di prova pubblica: nasconde l'acquisto. Questa non lo è.
        ''' </summary>
        Public ReadOnly Property BetaPubblica() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' La finestra dello stato degli aggiornamenti.
        ''' </summary>
        Public ReadOnly Property MainForm() As Form
            Get
                Return TasteSpicy.AutoUpdater.StateForm
            End Get
        End Property

        Public Property AutoUpdateServiceEnabled() As Boolean
            Get
                Return FrameworkSettings.Default.AutoUpdateServiceEnabled
            End Get
            Set(ByVal value As Boolean)
                FrameworkSettings.Default.AutoUpdateServiceEnabled = value
                FrameworkSettings.Default.Save()
            End Set
        End Property

        ''' <summary>
        ''' Il servizio di aggiornamento può essere bloccato dall'amministratore (impostazione AutoUpdateServiceBlockedReason).
        ''' </summary>
        Public ReadOnly Property AutoUpdateServiceBlocked() As Boolean
            Get
                Return Not String.IsNullOrEmpty(AutoUpdateServiceBlockedReason)
            End Get
        End Property

        Public ReadOnly Property AutoUpdateServiceBlockedReason() As String
            Get
                Return FrameworkSettings.Default.AutoUpdateServiceBlockedReason
            End Get
        End Property

        ''' <summary>
        ''' I GUID noti del database (tabella fraGlobalGUID: CI, GUID).
        ''' </summary>
        Public Function GlobalGUID(ByVal sKey As String) As Guid
            SyncLock mGlobalGUID
                Dim g As Guid
                If mGlobalGUID.TryGetValue(sKey, g) Then Return g
                Using cn As SqlConnection = ConnectionMan.MyConnection("GlobalGUID")
                    Using cmd As New SqlCommand("SELECT GUID FROM fraGlobalGUID WHERE CI = @CI", cn)
                        cmd.Parameters.AddWithValue("@CI", sKey)
                        cn.Open()
                        Dim o As Object = cmd.ExecuteScalar()
                        If o IsNot Nothing AndAlso Not IsDBNull(o) Then g = If(TypeOf o Is Guid, DirectCast(o, Guid), New Guid(o.ToString()))
                    End Using
                End Using
                If g <> Guid.Empty Then mGlobalGUID(sKey) = g
                Return g
            End SyncLock
        End Function

#End Region

#Region " Servizi "

        ''' <summary>
        ''' Un nome di file datato e univoco: prefisso-aaaaMMgg-HHmmss-fff.est (senza estensione se vuota).
        ''' </summary>
        Public Shared Function GetDefaultFileName(ByVal sPrefix As String, ByVal sExt As String) As String
            Dim s As String = sPrefix & "-" & Date.Now.ToString("yyyyMMdd-HHmmss-fff")
            If Not String.IsNullOrEmpty(sExt) AndAlso sExt.Trim <> String.Empty Then s &= "." & sExt.Trim
            Return s
        End Function

        ''' <summary>
        ''' Il tempo trascorso da dt, in parole.
        ''' </summary>
        Public Shared Function TimeSpanDS(ByVal dt As DateTime) As String
            Dim ts As TimeSpan = Date.Now - dt
            If ts.TotalDays >= 1 Then Return GetStringFormat("{0} giorni fa", CInt(Math.Floor(ts.TotalDays)))
            If ts.TotalHours >= 1 Then Return GetStringFormat("{0} ore fa", CInt(Math.Floor(ts.TotalHours)))
            If ts.TotalMinutes >= 1 Then Return GetStringFormat("{0} minuti fa", CInt(Math.Floor(ts.TotalMinutes)))
            Return GetString("adesso")
        End Function

        ''' <summary>
        ''' Apre un file, una cartella o un indirizzo con il programma associato.
        ''' </summary>
        Public Shared Sub OpenURL(ByVal sTarget As String)
            Try
                ' Mono 6 refuses to start a file that is not a program (Access denied): on Unix the
                ' target is handed to xdg-open, the desktop's program for its type.
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    Process.Start("xdg-open", """" & sTarget.Replace("\", "/") & """")
                Else
                    Process.Start(sTarget)
                End If
            Catch ex As Exception
                Current.EventMan.Generate(ex)
                Current.EventMan.Display()
            End Try
        End Sub

        ''' <summary>
        ''' Mostra le tabelle di un DataSet in una finestra (per difetto i dati di lingua).
        ''' </summary>
        Public Shared Sub ShowDataSet(Optional ByVal ds As DataSet = Nothing, Optional ByVal boModal As Boolean = False)
            If ds Is Nothing Then ds = priLocale()
            Dim frm As New Form With {.Text = ds.DataSetName, .Width = 800, .Height = 500}
            Dim cbo As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
            Dim grd As New DataGridView With {.Dock = DockStyle.Fill, .DataSource = ds}
            For Each dt As DataTable In ds.Tables
                cbo.Items.Add(dt.TableName)
            Next
            AddHandler cbo.SelectedIndexChanged, Sub() grd.DataMember = CStr(cbo.SelectedItem)
            frm.Controls.Add(grd)
            frm.Controls.Add(cbo)
            If cbo.Items.Count > 0 Then cbo.SelectedIndex = 0
            If boModal Then frm.ShowDialog() Else frm.Show()
        End Sub

        ''' <summary>
        ''' I filtri delle finestre di dialogo dei file: "PUB" per l'esportazione, "CEM" per l'importazione.
        ''' </summary>
        Public Function GetDialogFilter(ByVal sKind As String) As String
            Select Case sKind.ToUpperInvariant()
                Case "PUB"
                    Return String.Format("{0} (*.CEM)|*.CEM|{1} (*.XML)|*.XML|{2} (*.EPUB)|*.EPUB",
                                         GetString("File di scambio compresso"), GetString("File di scambio XML"), GetString("Libro elettronico"))
                Case "CEM"
                    Return String.Format("{0} (*.CEM)|*.CEM|{1} (*.XML)|*.XML",
                                         GetString("File di scambio compresso"), GetString("File di scambio XML"))
                Case Else
                    Return GetString("Tutti i file") & " (*.*)|*.*"
            End Select
        End Function

        ''' <summary>
        ''' Dà alla finestra lo stile dell'applicazione; i controlli del titolo (IAppWinStyle) prendono i colori del titolo.
        ''' </summary>
        Public Sub ApplyStyle(ByVal frm As Form)
            frm.BackColor = BackColor
            If TypeOf frm Is IFWin Then
                Dim ctls() As Control = DirectCast(frm, IFWin).TitleControls
                If ctls IsNot Nothing Then
                    For Each c As Control In ctls
                        If c Is Nothing Then Continue For
                        c.BackColor = SystemColors.ActiveCaption
                        c.ForeColor = SystemColors.ActiveCaptionText
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Chiede al programma di chiudersi (evento MustCloseCall); boForce chiude comunque l'applicazione.
        ''' </summary>
        Public Sub MustClose(ByVal boAsk As Boolean, ByVal boForce As Boolean)
            Dim e As New CancelEventArgs(False)
            RaiseEvent MustCloseCall(Me, e)
            If boForce AndAlso Not e.Cancel Then [Exit]()
        End Sub

        Public Sub [Exit]()
            Application.Exit()
        End Sub

#End Region

    End Class

End Namespace
