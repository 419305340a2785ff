' Stand-in for the docking library's DockPanel. It stays hidden itself: beside it, on its parent form, each
' side gets an area (tabs of the contents docked there, with a splitter); Float contents get their own tool
' window; documents become MDI children of the parent form. SaveAsXml/LoadFromXml keep the layout.
Imports System.Globalization
Imports System.Xml

Namespace Jallavik.Framework.UI.Docking

    Public Class DockPanel
        Inherits Panel

        Private mContenuti As New List(Of DockContent)
        Private mAree As New Dictionary(Of DockStyle, DockArea)
        Private mPagine As New Dictionary(Of DockContent, TabPage)
        Private mBordi As New Dictionary(Of DockContent, FormBorderStyle)
        Private mFinestre As New Dictionary(Of DockContent, Form)
        ''' <summary>Il documento di cui è stato alzato Activated l'ultima volta.</summary>
        Friend Attivato As DockContent

        Public Property ActiveAutoHideContent As IDockContent
        Public Property DockBackColor As Color = SystemColors.Control
        ''' <summary>
        ''' Larghezza (o altezza) di un'area di lato: frazione del form se minore di 1, altrimenti pixel.
        ''' </summary>
        Public Property DockLeftPortion As Double = 0.25
        Public Property ShowDocumentIcon As Boolean = True
        Public Property Skin As New DockPanelSkin

        Public Sub New()
            MyBase.Visible = False
        End Sub

        Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
            MyBase.SetVisibleCore(False)
        End Sub

        ''' <summary>
        ''' I contenuti mostrati come documento.
        ''' </summary>
        Public ReadOnly Property Documents() As IDockContent()
            Get
                Return mContenuti.Where(Function(c) c.DockState = DockState.Document).ToArray()
            End Get
        End Property

        Public Overloads Sub SuspendLayout(ByVal allWindows As Boolean)
            MyBase.SuspendLayout()
            If allWindows AndAlso Parent IsNot Nothing Then Parent.SuspendLayout()
        End Sub

        Public Overloads Sub ResumeLayout(ByVal performLayout As Boolean, ByVal allWindows As Boolean)
            If allWindows AndAlso Parent IsNot Nothing Then Parent.ResumeLayout(performLayout)
            MyBase.ResumeLayout(performLayout)
        End Sub

#Region " Collocazione dei contenuti "

        Private Shared Function Lato(ByVal stato As DockState) As DockStyle
            Select Case stato
                Case DockState.DockLeft, DockState.DockLeftAutoHide : Return DockStyle.Left
                Case DockState.DockRight, DockState.DockRightAutoHide : Return DockStyle.Right
                Case DockState.DockTop, DockState.DockTopAutoHide : Return DockStyle.Top
                Case DockState.DockBottom, DockState.DockBottomAutoHide : Return DockStyle.Bottom
            End Select
            Return DockStyle.None
        End Function

        Private Shared Function Area(ByVal stato As DockState) As DockAreas
            Select Case Lato(stato)
                Case DockStyle.Left : Return DockAreas.DockLeft
                Case DockStyle.Right : Return DockAreas.DockRight
                Case DockStyle.Top : Return DockAreas.DockTop
                Case DockStyle.Bottom : Return DockAreas.DockBottom
            End Select
            Return If(stato = DockState.Float, DockAreas.Float, DockAreas.Document)
        End Function

        ''' <summary>
        ''' Porta il contenuto nel posto del nuovo stato; False se le sue DockAreas non lo consentono.
        ''' </summary>
        Friend Function Colloca(ByVal c As DockContent, ByVal stato As DockState) As Boolean
            If (c.DockAreas And Area(stato)) = 0 Then Return False
            Dim frmMain As Form = Me.FindForm()
            If Not mBordi.ContainsKey(c) Then mBordi(c) = c.FormBorderStyle
            Stacca(c)
            If Not mContenuti.Contains(c) Then mContenuti.Add(c)
            Select Case stato
                Case DockState.Float
                    Dim frmFloat As New Form With {.FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False, _
                        .Text = c.TabText, .ContextMenuStrip = c.TabPageContextMenuStrip, .StartPosition = FormStartPosition.Manual, _
                        .Location = frmMain.PointToScreen(New Point(60, 60)), .Size = New Size(Math.Max(c.Width, 250), Math.Max(c.Height, 350))}
                    ' Closing the tool window closes the content (which only hides with HideOnClose).
                    AddHandler frmFloat.FormClosing, Sub(s As Object, e As FormClosingEventArgs)
                                                         If e.CloseReason <> CloseReason.UserClosing Then Return
                                                         e.Cancel = True
                                                         c.Close()
                                                     End Sub
                    Ospita(c, frmFloat)
                    mFinestre(c) = frmFloat
                    If Not c.IsHidden Then frmFloat.Show(frmMain)
                Case DockState.Document
                    c.TopLevel = True
                    c.FormBorderStyle = mBordi(c)
                    c.Dock = DockStyle.None
                    c.ShowIcon = ShowDocumentIcon
                    c.ContextMenuStrip = c.TabPageContextMenuStrip
                    TrattieniMenu(c)
                    c.MdiParent = frmMain
                    Dim mdi As MdiClient = frmMain.Controls.OfType(Of MdiClient)().First()
                    RemoveHandler mdi.Layout, AddressOf DocumentoDavanti
                    AddHandler mdi.Layout, AddressOf DocumentoDavanti
                    c.WindowState = FormWindowState.Maximized
                    If Not c.IsHidden Then c.Visible = True
                Case Else
                    Dim pag As New TabPage(c.TabText)
                    Ospita(c, pag)
                    mPagine(c) = pag
                    If Not c.IsHidden Then
                        AreaDi(Lato(stato)).Schede.TabPages.Add(pag)
                        AreaDi(Lato(stato)).Schede.SelectedTab = pag
                    End If
            End Select
            AggiornaAree()
            Return True
        End Function

        ''' <summary>
        ''' Mono non alza Activated del documento portato davanti (menu Finestra, Activate) se non ha visto disattivarsi
        ''' l'altro: lo alza il DockPanel quando il client MDI, riordinando i figli, ne ha uno nuovo davanti.
        ''' </summary>
        Private Sub DocumentoDavanti(ByVal sender As Object, ByVal e As LayoutEventArgs)
            Dim frm As Form = TryCast(CType(sender, Control).Controls.Cast(Of Control)().FirstOrDefault(), Form)
            If frm Is Nothing OrElse Not frm.Visible OrElse frm Is Attivato Then Return
            Attivato = Nothing
            If TypeOf frm Is DockContent Then CType(frm, DockContent).Attiva()
            ' e MdiChildActivate della finestra principale (dal menu Finestra Mono non lo alza): Form.Activate lo alza
            frm.Activate()
        End Sub

        Private Sub Ospita(ByVal c As DockContent, ByVal ctlContenitore As Control)
            c.TopLevel = False
            c.FormBorderStyle = FormBorderStyle.None
            c.Dock = DockStyle.Fill
            ctlContenitore.Controls.Add(c)
            If Not c.IsHidden Then c.Visible = True
        End Sub

        ''' <summary>
        ''' Toglie il contenuto dal suo posto attuale (linguetta, finestra flottante o figlio MDI).
        ''' </summary>
        Private Sub Stacca(ByVal c As DockContent)
            Dim pag As TabPage = Nothing
            If mPagine.TryGetValue(c, pag) Then
                TogliPagina(pag)
                pag.Controls.Remove(c)
                mPagine.Remove(c)
                pag.Dispose()
            End If
            Dim frmFloat As Form = Nothing
            If mFinestre.TryGetValue(c, frmFloat) Then
                frmFloat.Controls.Remove(c)
                mFinestre.Remove(c)
                frmFloat.Dispose()
            End If
            If c.IsMdiChild Then
                Dim frmMain As Form = c.MdiParent
                StaccaGestoreMdi(c)
                c.MdiParent = Nothing
                ' Mono restores the other children when one leaves: the documents stay maximized.
                If frmMain.ActiveMdiChild IsNot Nothing Then frmMain.ActiveMdiChild.WindowState = FormWindowState.Maximized
            End If
            If c.ContextMenuStrip Is c.TabPageContextMenuStrip Then c.ContextMenuStrip = Nothing
            DirectCast(c, Form).Hide()
        End Sub

        ''' <summary>
        ''' Mono merges the first MenuStrip of an MDI child into the main menu, and its revert fails on a main
        ''' menu that holds other items than menus (a search box): a document keeps its MenuStrip, in a panel.
        ''' </summary>
        Private Shared Sub TrattieniMenu(ByVal c As Form)
            For Each ms As MenuStrip In c.Controls.OfType(Of MenuStrip)().ToList()
                Dim pan As New Panel With {.Dock = ms.Dock, .Height = ms.PreferredSize.Height}
                Dim nIndice As Integer = c.Controls.GetChildIndex(ms)
                c.Controls.Add(pan)
                c.Controls.SetChildIndex(pan, nIndice)
                pan.Controls.Add(ms)
            Next
        End Sub

        ''' <summary>
        ''' Mono leaves its MDI window manager's handlers on a form taken out of MDI, and they then fail on
        ''' every move or resize: they are taken off here (under .NET the field does not exist).
        ''' </summary>
        Private Shared Sub StaccaGestoreMdi(ByVal c As Form)
            Dim fi As Reflection.FieldInfo = GetType(Form).GetField("window_manager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim wm As Object = If(fi Is Nothing, Nothing, fi.GetValue(c))
            If wm Is Nothing OrElse wm.GetType().Name <> "MdiWindowManager" Then Return
            Dim gestore = Function(sNome As String) CType([Delegate].CreateDelegate(GetType(EventHandler), wm, sNome), EventHandler)
            RemoveHandler c.Closed, gestore("FormClosed")
            RemoveHandler c.TextChanged, gestore("FormTextChangedHandler")
            RemoveHandler c.SizeChanged, gestore("FormSizeChangedHandler")
            RemoveHandler c.LocationChanged, gestore("FormLocationChangedHandler")
            RemoveHandler c.VisibleChanged, gestore("FormVisibleChangedHandler")
        End Sub

        Private Shared Sub TogliPagina(ByVal pag As TabPage)
            Dim tab As TabControl = TryCast(pag.Parent, TabControl)
            If tab Is Nothing Then Return
            tab.TabPages.Remove(pag)
            ' Mono leaves hidden the page it selects in place of the one taken away: it is selected again. Nor does it
            ' scroll the tabs back when the last one goes: the first is selected on the way, so that they show from it.
            Dim i As Integer = tab.SelectedIndex
            tab.SelectedIndex = -1
            If tab.TabCount > 0 Then
                tab.SelectedIndex = 0
                tab.SelectedIndex = Math.Max(0, Math.Min(i, tab.TabCount - 1))
            End If
        End Sub

        Friend Sub Rimuovi(ByVal c As DockContent)
            If c.IsDisposed Then
                mPagine.Remove(c)
            Else
                Stacca(c)
            End If
            mContenuti.Remove(c)
            mBordi.Remove(c)
            AggiornaAree()
        End Sub

        Friend Sub Nascondi(ByVal c As DockContent)
            Dim pag As TabPage = Nothing
            Dim frmFloat As Form = Nothing
            If mPagine.TryGetValue(c, pag) Then TogliPagina(pag)
            If mFinestre.TryGetValue(c, frmFloat) Then frmFloat.Hide() Else DirectCast(c, Form).Hide()
            AggiornaAree()
        End Sub

        Friend Sub Mostra(ByVal c As DockContent)
            Dim pag As TabPage = Nothing
            If mPagine.TryGetValue(c, pag) Then
                Dim tab As TabControl = AreaDi(Lato(c.DockState)).Schede
                If pag.Parent Is Nothing Then tab.TabPages.Add(pag)
                c.Visible = True
                AggiornaAree()
                tab.SelectedTab = pag
            Else
                Dim frm As Form = Nothing
                If mFinestre.TryGetValue(c, frm) Then c.Visible = True Else frm = c
                frm.Show()
                frm.Activate()
            End If
        End Sub

        Friend Sub AggiornaTitolo(ByVal c As DockContent)
            Dim pag As TabPage = Nothing
            Dim frmFloat As Form = Nothing
            If mPagine.TryGetValue(c, pag) Then pag.Text = c.TabText
            If mFinestre.TryGetValue(c, frmFloat) Then frmFloat.Text = c.TabText
        End Sub

        ''' <summary>
        ''' L'area di un lato, creata sul form accanto al client MDI la prima volta che serve.
        ''' </summary>
        Private Function AreaDi(ByVal lato As DockStyle) As DockArea
            Dim a As DockArea = Nothing
            If mAree.TryGetValue(lato, a) Then Return a
            Dim ctlHost As Control = If(Me.Parent, Me.FindForm())
            a = New DockArea(lato, Me)
            mAree(lato) = a
            ctlHost.Controls.Add(a)
            ctlHost.Controls.Add(a.Divisore)
            ' The layout docks the side controls from the last child to the first (the MDI client, Fill, comes
            ' last): at the front the area goes inside the form's bars, its splitter inside the area.
            ctlHost.Controls.SetChildIndex(a, 0)
            ctlHost.Controls.SetChildIndex(a.Divisore, 0)
            Return a
        End Function

        Private Sub AggiornaAree()
            For Each a As DockArea In mAree.Values
                a.Visible = a.Schede.TabPages.Count > 0
                a.Divisore.Visible = a.Visible
                a.BackColor = DockBackColor
            Next
        End Sub

#End Region

#Region " Salvataggio della disposizione "

        ''' <summary>
        ''' Scrive in XML, in ordine, la stringa di ogni contenuto, il suo stato e se è nascosto, e la misura delle aree.
        ''' </summary>
        Public Sub SaveAsXml(ByVal fileName As String)
            Dim xDoc As New XmlDocument
            Dim xRoot As XmlElement = xDoc.CreateElement("DockPanel")
            xDoc.AppendChild(xRoot)
            For Each a As DockArea In mAree.Values
                Dim xA As XmlElement = xDoc.CreateElement("Area")
                xA.SetAttribute("Lato", a.Dock.ToString())
                xA.SetAttribute("Misura", If(a.Dock = DockStyle.Left OrElse a.Dock = DockStyle.Right, a.Width, a.Height).ToString(CultureInfo.InvariantCulture))
                xRoot.AppendChild(xA)
            Next
            For Each c As DockContent In mContenuti
                Dim xC As XmlElement = xDoc.CreateElement("Content")
                xC.SetAttribute("PersistString", c.PersistString)
                xC.SetAttribute("DockState", c.DockState.ToString())
                xC.SetAttribute("IsHidden", c.IsHidden.ToString())
                xRoot.AppendChild(xC)
            Next
            xDoc.Save(fileName)
        End Sub

        ''' <summary>
        ''' Rimette i contenuti come li ha scritti SaveAsXml; il delegato dà il contenuto di ogni stringa.
        ''' </summary>
        Public Sub LoadFromXml(ByVal fileName As String, ByVal deserializeContent As DeserializeDockContent)
            Dim xDoc As New XmlDocument
            xDoc.Load(fileName)
            For Each xA As XmlElement In xDoc.DocumentElement.SelectNodes("Area")
                Dim a As DockArea = AreaDi(CType([Enum].Parse(GetType(DockStyle), xA.GetAttribute("Lato")), DockStyle))
                Dim iMisura As Integer = Integer.Parse(xA.GetAttribute("Misura"), CultureInfo.InvariantCulture)
                If a.Dock = DockStyle.Left OrElse a.Dock = DockStyle.Right Then a.Width = iMisura Else a.Height = iMisura
            Next
            For Each xC As XmlElement In xDoc.DocumentElement.SelectNodes("Content")
                Dim c As DockContent = TryCast(deserializeContent(xC.GetAttribute("PersistString")), DockContent)
                Dim stato As DockState = CType([Enum].Parse(GetType(DockState), xC.GetAttribute("DockState")), DockState)
                If c Is Nothing OrElse stato = DockState.Unknown Then Continue For
                c.Show(Me, stato)
                If Boolean.Parse(xC.GetAttribute("IsHidden")) Then c.Hide()
            Next
            AggiornaAree()
        End Sub

#End Region

        ''' <summary>
        ''' Un lato del DockPanel: le linguette dei contenuti che vi stanno e lo splitter che ne cambia la misura.
        ''' </summary>
        Private Class DockArea
            Inherits Panel

            Friend ReadOnly Schede As New TabControl
            Friend ReadOnly Divisore As New Splitter

            Public Sub New(ByVal lato As DockStyle, ByVal dp As DockPanel)
                Dim ctlHost As Control = If(dp.Parent, dp.FindForm())
                Me.Dock = lato
                Me.Divisore.Dock = lato
                Me.Visible = False
                Dim dMisura As Double = dp.DockLeftPortion
                If lato = DockStyle.Left OrElse lato = DockStyle.Right Then
                    Me.Width = CInt(If(dMisura < 1, dMisura * ctlHost.ClientSize.Width, dMisura))
                Else
                    Me.Height = CInt(If(dMisura < 1, dMisura * ctlHost.ClientSize.Height, dMisura))
                End If
                Schede.Dock = DockStyle.Fill
                Schede.Alignment = If(lato = DockStyle.Bottom, TabAlignment.Top, TabAlignment.Bottom)
                Me.Controls.Add(Schede)
                AddHandler Schede.MouseUp, AddressOf Schede_MouseUp
            End Sub

            ''' <summary>
            ''' Il tasto destro su una linguetta apre il menu del suo contenuto (TabPageContextMenuStrip).
            ''' </summary>
            Private Sub Schede_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
                If e.Button <> MouseButtons.Right Then Return
                For i As Integer = 0 To Schede.TabCount - 1
                    If Schede.GetTabRect(i).Contains(e.Location) AndAlso Schede.TabPages(i).Controls.Count > 0 Then
                        Dim c As DockContent = TryCast(Schede.TabPages(i).Controls(0), DockContent)
                        If c IsNot Nothing AndAlso c.TabPageContextMenuStrip IsNot Nothing Then c.TabPageContextMenuStrip.Show(Schede, e.Location)
                    End If
                Next
            End Sub

        End Class

    End Class

End Namespace
