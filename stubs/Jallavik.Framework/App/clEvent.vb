' Stand-in for the maker's framework (Jallavik.Framework.App.clEvent, reached as BaseApp.Current.EventMan):
' the numbered messages of the locale data, written to the fraEventLog table and shown with their buttons.
Imports System.Data.SqlClient
Imports Microsoft.Win32

Namespace Jallavik.Framework.App

    Public Class clEvent

        ''' <summary>
        ''' Il pulsante premuto, numerato come MsgBoxResult di Windows, poi i pulsanti del framework.
        ''' </summary>
        Public Enum MsgBoxResult
            Ok = 1
            Cancel = 2
            Abort = 3
            Retry = 4
            Ignore = 5
            Yes = 6
            No = 7
            YesAll = 8
            OkAll = 9
            All = 10
        End Enum

        Public Delegate Sub deleEventDisplayAsyncronous(ByVal iIDRif As Integer, ByVal iRisp As MsgBoxResult)

        ' ----- Messaggio in attesa di essere mostrato -----
        Private mID As Integer
        Private mTitolo As String
        Private mTesto As String
        Private mIcona As MessageBoxIcon
        Private mPulsanti As List(Of KeyValuePair(Of MsgBoxResult, String))
        Private mConstants As New Dictionary(Of String, String)
        Private mStatusBar As ToolStrip

        ''' <summary>
        ''' La barra di stato in cui Indicate scrive.
        ''' </summary>
        Public Property StatusBar() As ToolStrip
            Get
                Return mStatusBar
            End Get
            Set(ByVal value As ToolStrip)
                mStatusBar = value
            End Set
        End Property

        ''' <summary>
        ''' Testi costanti dell'applicazione per chiave (es. "User.AuthorizationRequest").
        ''' </summary>
        Public Property Constants(ByVal sKey As String) As String
            Get
                Dim s As String = Nothing
                mConstants.TryGetValue(sKey, s)
                Return s
            End Get
            Set(ByVal value As String)
                mConstants(sKey) = value
            End Set
        End Property

        ''' <summary>
        ''' Se diversa da zero, Display non mostra la finestra e rende questa risposta (per le prove automatiche).
        ''' </summary>
        Public Property AutoReply() As MsgBoxResult

        ''' <summary>
        ''' L'ultimo messaggio generato: numero e testo.
        ''' </summary>
        Public ReadOnly Property LastID() As Integer
            Get
                Return mID
            End Get
        End Property

        Public ReadOnly Property LastText() As String
            Get
                Return mTesto
            End Get
        End Property

        ''' <summary>
        ''' Costruisce il messaggio iID dei dati di lingua con gli argomenti, lo scrive nel registro eventi
        ''' (fraEventLog) e lo tiene pronto per Display.
        ''' </summary>
        Public Function Generate(ByVal iID As Integer, ByVal ParamArray args() As Object) As Boolean
            Dim dt As DataTable = BaseApp.Current.LocaleDataSet.Tables("Messaggi")
            Dim dr As DataRow = If(dt Is Nothing, Nothing, dt.Rows.Find(iID))
            Dim sTesto As String
            Dim sPulsanti As String = "Ok"
            Dim sIcona As String = "Information"
            If args Is Nothing Then args = New Object() {}
            For i As Integer = 0 To args.Length - 1
                If TypeOf args(i) Is Exception Then args(i) = DirectCast(args(i), Exception).Message
            Next
            ' un segnaposto senza argomento resta vuoto
            Dim argsTesto(Math.Max(args.Length, 10) - 1) As Object
            args.CopyTo(argsTesto, 0)
            If dr Is Nothing Then
                sTesto = BaseApp.GetString("Evento") & " " & iID & If(args.Length > 0, ": " & String.Join(", ", args), "")
                mTitolo = BaseApp.Current.PublicName
            Else
                sTesto = String.Format(dr("Testo").ToString(), argsTesto)
                mTitolo = If(dr.IsNull("Titolo"), BaseApp.Current.PublicName, dr("Titolo").ToString())
                If Not dr.IsNull("Pulsanti") Then sPulsanti = dr("Pulsanti").ToString()
                If Not dr.IsNull("Icona") Then sIcona = dr("Icona").ToString()
            End If
            SyncLock Me
                mID = iID
                mTesto = sTesto
                mIcona = CType([Enum].Parse(GetType(MessageBoxIcon), sIcona, True), MessageBoxIcon)
                mPulsanti = New List(Of KeyValuePair(Of MsgBoxResult, String))
                ' "Yes=Solo questa volta;No": ogni pulsante con la sua eventuale didascalia
                For Each s As String In sPulsanti.Split(";"c)
                    If s.Trim = String.Empty Then Continue For
                    Dim p() As String = s.Split(New Char() {"="c}, 2)
                    Dim r As MsgBoxResult = CType([Enum].Parse(GetType(MsgBoxResult), p(0).Trim, True), MsgBoxResult)
                    mPulsanti.Add(New KeyValuePair(Of MsgBoxResult, String)(r, If(p.Length > 1, p(1), BaseApp.GetString(priDidascalia(r)))))
                Next
            End SyncLock
            priScriviLog(iID, sTesto)
            Return True
        End Function

        ''' <summary>
        ''' Un errore imprevisto (messaggio 1).
        ''' </summary>
        Public Function Generate(ByVal ex As Exception) As Boolean
            Return Generate(1, ex.Message)
        End Function

        Private Shared Function priDidascalia(ByVal r As MsgBoxResult) As String
            Select Case r
                Case MsgBoxResult.Ok : Return "OK"
                Case MsgBoxResult.Cancel : Return "Annulla"
                Case MsgBoxResult.Abort : Return "Interrompi"
                Case MsgBoxResult.Retry : Return "Riprova"
                Case MsgBoxResult.Ignore : Return "Ignora"
                Case MsgBoxResult.Yes : Return "Sì"
                Case MsgBoxResult.No : Return "No"
                Case MsgBoxResult.YesAll : Return "Sì a tutti"
                Case MsgBoxResult.OkAll : Return "OK a tutti"
                Case Else : Return "Tutti"
            End Select
        End Function

        Private Sub priScriviLog(ByVal iID As Integer, ByVal sTesto As String)
            Try
                Dim sUtente As String = String.Empty
                If Users.clUtente.CurrentUser IsNot Nothing AndAlso Users.clUtente.CurrentUser.IsLogged Then sUtente = Users.clUtente.CurrentUser.Campi("CI")
                Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("EventLog")
                    Using cmd As New SqlCommand("INSERT INTO fraEventLog (GUID, dtEvento, ID, Livello, DS, UtenteCI) VALUES (@GUID, @dtEvento, @ID, @Livello, @DS, @UtenteCI)", cn)
                        cmd.Parameters.AddWithValue("@GUID", Guid.NewGuid())
                        cmd.Parameters.AddWithValue("@dtEvento", Date.Now)
                        cmd.Parameters.AddWithValue("@ID", iID)
                        cmd.Parameters.AddWithValue("@Livello", CInt(mIcona))
                        cmd.Parameters.AddWithValue("@DS", sTesto)
                        cmd.Parameters.AddWithValue("@UtenteCI", sUtente)
                        cn.Open()
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As Exception
                ' senza database il messaggio si mostra comunque
                Trace.WriteLine("fraEventLog: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Mostra il messaggio generato e rende il pulsante premuto.
        ''' </summary>
        Public Function Display() As MsgBoxResult
            If mPulsanti Is Nothing Then Return MsgBoxResult.Ok
            If AutoReply <> 0 Then Return AutoReply
            Using frm As Form = priForm()
                frm.ShowDialog()
                Return CType(frm.Tag, MsgBoxResult)
            End Using
        End Function

        ''' <summary>
        ''' Mostra il messaggio senza attendere; alla chiusura chiama deleCallBack(numero, pulsante).
        ''' </summary>
        Public Sub Display(ByVal deleCallBack As deleEventDisplayAsyncronous)
            Dim iID As Integer = mID
            If AutoReply <> 0 Then
                deleCallBack(iID, AutoReply)
                Return
            End If
            Dim frm As Form = priForm()
            AddHandler frm.FormClosed, Sub() deleCallBack(iID, CType(frm.Tag, MsgBoxResult))
            frm.Show()
        End Sub

        Private Function priForm() As Form
            Dim frm As New Form With {.Text = mTitolo, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False,
                                      .StartPosition = FormStartPosition.CenterScreen, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .ShowInTaskbar = False}
            Dim tbl As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .RowCount = 2, .Padding = New Padding(10)}
            Dim ico As Icon = SystemIcons.Information
            Select Case mIcona
                Case MessageBoxIcon.Question : ico = SystemIcons.Question
                Case MessageBoxIcon.Exclamation : ico = SystemIcons.Exclamation
                Case MessageBoxIcon.Error : ico = SystemIcons.Error
            End Select
            tbl.Controls.Add(New PictureBox With {.Image = ico.ToBitmap, .Size = New Size(36, 36)}, 0, 0)
            tbl.Controls.Add(New Label With {.Text = mTesto, .AutoSize = True, .MaximumSize = New Size(480, 0), .Margin = New Padding(6)}, 1, 0)
            Dim bar As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Fill}
            tbl.Controls.Add(bar, 0, 1)
            tbl.SetColumnSpan(bar, 2)
            ' chiudendo la finestra: Annulla, altrimenti No, altrimenti l'ultimo pulsante
            frm.Tag = mPulsanti(mPulsanti.Count - 1).Key
            If mPulsanti.Exists(Function(p) p.Key = MsgBoxResult.No) Then frm.Tag = MsgBoxResult.No
            If mPulsanti.Exists(Function(p) p.Key = MsgBoxResult.Cancel) Then frm.Tag = MsgBoxResult.Cancel
            For i As Integer = mPulsanti.Count - 1 To 0 Step -1
                Dim r As MsgBoxResult = mPulsanti(i).Key
                Dim bu As New Button With {.Text = mPulsanti(i).Value, .AutoSize = True, .MinimumSize = New Size(80, 0)}
                AddHandler bu.Click, Sub()
                                         frm.Tag = r
                                         frm.Close()
                                     End Sub
                bar.Controls.Add(bu)
                If i = 0 Then frm.AcceptButton = bu
            Next
            frm.Controls.Add(tbl)
            Return frm
        End Function

        ''' <summary>
        ''' Scrive sText nell'elemento sPanel della barra di stato.
        ''' </summary>
        Public Sub Indicate(ByVal sPanel As String, ByVal sText As String)
            If mStatusBar Is Nothing Then Return
            If mStatusBar.InvokeRequired Then
                mStatusBar.BeginInvoke(New Action(Of String, String)(AddressOf Indicate), sPanel, sText)
                Return
            End If
            Dim items() As ToolStripItem = mStatusBar.Items.Find(sPanel, True)
            If items.Length > 0 Then items(0).Text = sText
        End Sub

        ''' <summary>
        ''' La versione del motore del browser di sistema (Internet Explorer), 0.0 se assente.
        ''' </summary>
        Public ReadOnly Property IEVersion() As Version
            Get
                Try
                    Using k As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Internet Explorer")
                        If k IsNot Nothing Then
                            Dim s As String = CStr(If(k.GetValue("svcVersion"), k.GetValue("Version")))
                            If Not String.IsNullOrEmpty(s) Then Return New Version(s)
                        End If
                    End Using
                Catch
                End Try
                Return New Version(0, 0)
            End Get
        End Property

    End Class

End Namespace
