' Test handlers for a form, each wired to a button, menu item, timer or check box, that exercise
' framework services one at a time. They cover a TripleDES round trip, data-object fills into the
' shared dsCemFU data set with XML export and import, tree models, the event manager, a custom
' message box, a search engine that streams results into a web browser control, script-to-form
' calls and icon libraries. State shared between handlers lives in form fields: dsCemFU, tree,
' treo, dsTest, sLaunchFile, dtTest and cIco. Some handlers need another to run first:
' buDeconverti decrypts what buConverti wrote, buMostra reads the flags the check boxes put in
' txtButtons, and comSelPro only has items after buINIT binds them.
Imports System.Text
Imports Jallavik.Framework
Imports Jallavik.Framework.UI
Imports Jallavik.Framework.UI.Icons
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Core
Imports Jallavik.Framework.Data
Imports Jallavik.DataObjects.Library

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a radio button in rectangle r, checked only when rowObject is the very object the
    ''' parent-project grid has selected. The test uses Is, so it compares references: an equal but
    ''' distinct row object draws unchecked. The function returns True in every case.
    ''' </summary>
    Private Function priTestDraw(ByVal e As System.EventArgs, ByVal g As System.Drawing.Graphics, ByVal r As Rectangle, ByVal rowObject As Object) As Boolean

        Dim state As Windows.Forms.VisualStyles.RadioButtonState
        If rowObject Is grdProgettoPadre.SelectedObject Then
            state = Windows.Forms.VisualStyles.RadioButtonState.CheckedNormal
        Else
            state = Windows.Forms.VisualStyles.RadioButtonState.UncheckedNormal
        End If
        RadioButtonRenderer.DrawRadioButton(g, r.Location, state)
        Return True
    End Function


    Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' InputBox is prefilled with the current sLaunchFile, so the last value is offered again;
        ' cancelling returns an empty string, which replaces it. The ProcessExit handler is
        ' registered before the application is asked to close.
        sLaunchFile = InputBox("Inserisci il file eseguibile da far avviare:", "Named Pipes", sLaunchFile)
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf ProcessExit
        BaseApp.Current.MustClose(False, True)
    End Sub
    Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        grdCheck.ColumnCheckVisible = True

        ' The data source is bound only when the named layout loads, so a failed LoadLayout leaves
        ' the grid without data. The check column is switched on before the layout loads.
        If grdCheck.LoadLayout("MAC.PRO.DOM") Then
            grdCheck.SetDataSource(BaseApp.Current.LocaleDataSet, "MacchinaDomanda01")
        End If
    End Sub

    Private Sub buConverti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buConverti.Click
        Dim td As clTripleDES
        ' An empty IV box gets a fresh GUID, which is written back to the box so the same IV can
        ' be reused for decryption; text that is not a GUID makes New Guid throw a
        ' FormatException.
        If txtIV.Text = "" Then
            txtIV.Text = Guid.NewGuid.ToString
        End If
        ' The key text and the IV GUID together set up the cipher, so buDeconverti gives the plain
        ' text back only while both boxes keep the values used here.
        td = New clTripleDES(txtKey.Text, New Guid(txtIV.Text))
        txtConvertiOut.Text = td.Encrypt(txtTesto.Text)

    End Sub

    Private Sub buDeconverti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buDeconverti.Click
        Dim td As clTripleDES
        If txtIV.Text = "" Then
            txtIV.Text = Guid.NewGuid.ToString
        End If
        td = New clTripleDES(txtKey.Text, New Guid(txtIV.Text))
        ' The input is txtConvertiOut, the output of buConverti, so this handler completes a round
        ' trip rather than decrypting separate input.
        txtDeconvertiOut.Text = td.Decrypt(txtConvertiOut.Text)

    End Sub

    Private Sub buEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buEsporta.Click
        Dim do1 As IDataObject(Of DataSet)
        Dim com As DataObjectCommand
        ' The Norma data object fills the Norma, Requisito and Statistiche tables of dsCemFU
        ' through the GetNorma command, with a global GUID looked up from a code as its parameter.
        do1 = factory.Create("Norma")
        com = New DataObjectCommand("GetNorma", BaseApp.Current.GlobalGUID("98/37/CE"), New String() {"Norma", "Requisito", "Statistiche"})
        do1.Fill(dsCemFU, com)

        ' A copy is bound to the document: a data set bound to one stays bound to it, and can then
        ' neither be filled again (its tables are cleared first) nor be bound to another document.
        Dim dx As New System.Xml.XmlDataDocument(dsCemFU.Copy)
        ' The name comes from GetDefaultFileName with a prefix and an extension and is placed in
        ' the root of drive C; Save overwrites any file already there.
        Dim file As String = "C:\" & BaseApp.GetDefaultFileName("CEM", "XML")

        dx.Save(file)
    End Sub

    Private Sub buImporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buImporta.Click
        Dim do1 As IDataObject(Of DataSet)
        Dim com As DataObjectCommand
        do1 = factory.Create("Norma")
        com = New DataObjectCommand("GetNorma", BaseApp.Current.GlobalGUID("98/37/CE"), New String() {"Norma", "Requisito", "Statistiche"})

        ' The file is loaded into an empty copy of the tables and merged into dsCemFU: a document
        ' loads only while it holds no data, and dsCemFU may already hold rows of an earlier fill.
        Dim dx As New System.Xml.XmlDataDocument(dsCemFU.Clone)
        ' The path is fixed, so Load throws when the file is absent.
        Dim file As String = "C:\CEM-20090310-103000-400.XML"


        dx.Load(file)
        ' Merge adds the loaded rows to dsCemFU; tables with a primary key have matching rows
        ' updated instead of duplicated.
        dsCemFU.Merge(dx.DataSet)
    End Sub

    ''' <summary>
    ''' Created once, on the first Button13 click, and reused afterwards, so every later click
    ''' assigns the same model instance to TV.
    ''' </summary>
    Private tree As Core.UI.Tree.BaseTreeModel

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim do1 As IDataObject(Of DataSet)
        Dim com As DataObjectCommand
        do1 = factory.Create("Azienda")
        ' GetAziende takes Nothing as its parameter here and fills the Azienda and Statistiche
        ' tables of dsCemFU.
        com = New DataObjectCommand("GetAziende", Nothing, New String() {"Azienda", "Statistiche"})

        do1.Fill(dsCemFU, com)
        If tree Is Nothing Then
            tree = New Core.UI.Tree.BaseTreeModel
        End If
        TV.Model = tree

    End Sub


    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        TV.ExpandAll()
        Dim com As DataObjectCommand

        com = New DataObjectCommand("prova")
        com.LoadParameters("").ClearBeforeFill = False


    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' The typed table adapter fills dsCemFU.Azienda directly, without the data object, and
        ' Using disposes it when the fill ends.
        Using ta As New Datasets.cemfuDataSetTableAdapters.AziendaTableAdapter
            ta.Fill(dsCemFU.Azienda)

        End Using
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Dim nn As Integer
        Dim com As DataObjectCommand
        Dim do1 As IDataObject(Of DataSet)
        Dim rowAzienda, rowParent As DataRow
        Dim nomeRelation
        nn = 0
        do1 = factory.Create("Azienda")
        com = New DataObjectCommand("GetAziende", Nothing, New String() {"Azienda", "Progetto", "Statistiche"})

        ' Setting EnforceConstraints to True checks the rows already present and throws a
        ' ConstraintException if any of them break a constraint.
        dsCemFU.EnforceConstraints = True

        ' The entry under the empty name keeps existing rows and upserts the incoming ones. With
        ' Upsert, incoming values replace only the current version, so changed rows end up
        ' Modified. Statistiche gets its own entry and is cleared before the fill.
        com.LoadParameters("").ClearBeforeFill = False
        com.LoadParameters("").FillLoadOption = LoadOption.Upsert

        com.LoadParameters("Statistiche").ClearBeforeFill = True
        com.LoadParameters("Statistiche").FillLoadOption = LoadOption.Upsert
        do1.Fill(dsCemFU, com)

        With dsCemFU.Azienda
            ' For a table named Azienda this gives FK_Azienda_Statistiche.
            nomeRelation = "FK_" & .TableName & "_Statistiche"

            ' An empty filter and sort with CurrentRows counts every row that is not deleted; when
            ' that count is zero the loop is skipped, even if deleted rows remain.
            nn = .Select("", "", DataViewRowState.CurrentRows).Length
            If nn > 0 Then
                'cycle and check rowstate, then use rejectchanges
                For Each rowAzienda In .Select("", " RagioneSociale ASC ", DataViewRowState.CurrentRows Or DataViewRowState.Deleted)
                    If rowAzienda.RowState <> DataRowState.Deleted Then


                        'controlla se ci sono delle parent relations con questo nome
                        If .ParentRelations.Contains(nomeRelation) Then
                            'se ci sono, recupera i parent

                            For Each rowParent In rowAzienda.GetParentRows(nomeRelation)
                            Next
                        End If

                    Else

                        ' RejectChanges brings the deleted row back with its original values and
                        ' Delete marks it deleted again, so any edits made before the earlier
                        ' deletion are dropped. Added rows that were deleted are detached and
                        ' never reach this branch.
                        rowAzienda.RejectChanges()
                        rowAzienda.Delete()

                        'elimina la riga selezionata, in modo da apportare le modifiche alla rimozione della riga
                    End If
                Next
            End If
        End With


        ' With constraints off, AcceptChanges removes the rows marked Deleted and turns Modified
        ' rows Unchanged. The data set stays unenforced for later handlers.
        dsCemFU.EnforceConstraints = False
        dsCemFU.AcceptChanges()
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim msg As String
        Try
            ' Event 301 is raised with a text and shown through the deleError delegate; the
            ' exception thrown next then runs the same display through the overload that takes an
            ' exception.
            App.BaseApp.Current.EventMan.Generate(301, "TEST")
            App.BaseApp.Current.EventMan.Display(deleError)
            msg = ""

            msg = "Mancano 10 secondi alla fusione del nocciolo." & vbCrLf & "Si consiglia di evacuare la zona nel più breve tempo possibile." & vbCrLf & vbCrLf & "Per maggiori informazioni, contattare Jallavik s.r.l."
            ' The message is thrown into this block's own Catch, so the exception path of the
            ' event manager gets tested.
            Throw New Exception(msg)
        Catch ex As Exception
            App.BaseApp.Current.EventMan.Generate(ex)
            App.BaseApp.Current.EventMan.Display(deleError)

        End Try

    End Sub
    ''' <summary>
    ''' Shows the event id and the pressed button's enumeration name as one message.
    ''' </summary>
    Private Sub EventDisplayAsyncronous(ByVal iIDRif As Integer, ByVal iRisp As clEvent.MsgBoxResult)
        MsgBox("Per l'errore " + CStr(iIDRif) + " e' stato premuto il tasto " + iRisp.ToString)
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click

    End Sub


    Private Sub cheMSG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cheMsgBoxSetForeground.CheckedChanged, cheMsgBoxRTLReading.CheckedChanged, cheMsgBoxRight.CheckedChanged, _
    cheMsgBoxHelp.CheckedChanged, cheAbortRetryIgnore.CheckedChanged, cheApplicationModal.CheckedChanged, cheCritical.CheckedChanged, cheDefaultButton1.CheckedChanged, cheDefaultButton2.CheckedChanged, _
    cheDefaultButton3.CheckedChanged, cheExclamation.CheckedChanged, cheFatalException.CheckedChanged, cheInformation.CheckedChanged, cheOkCancel.CheckedChanged, cheOkOnly.CheckedChanged, cheQuestion.CheckedChanged, _
    cheRetryCancel.CheckedChanged, cheSystemModal.CheckedChanged, cheYesNo.CheckedChanged, cheYesNoCancel.CheckedChanged
        Dim iValue As Integer


        ' Each check box's Tag holds an integer flag, and the flags of the checked boxes are OR-ed
        ' into one value; for example, only two checked boxes with Tags 4 and 32 give 36. IIf
        ' evaluates both branches, so a Tag that cannot be converted to Integer throws even when
        ' its box is unchecked.
        iValue = IIf(cheApplicationModal.Checked, CInt(cheApplicationModal.Tag), 0) Or _
        IIf(cheYesNoCancel.Checked, CInt(cheYesNoCancel.Tag), 0) Or _
        IIf(cheYesNo.Checked, CInt(cheYesNo.Tag), 0) Or _
        IIf(cheSystemModal.Checked, CInt(cheSystemModal.Tag), 0) Or _
        IIf(cheRetryCancel.Checked, CInt(cheRetryCancel.Tag), 0) Or _
        IIf(cheQuestion.Checked, CInt(cheQuestion.Tag), 0) Or _
        IIf(cheOkOnly.Checked, CInt(cheOkOnly.Tag), 0) Or _
        IIf(cheOkCancel.Checked, CInt(cheOkCancel.Tag), 0) Or _
        IIf(cheMsgBoxSetForeground.Checked, CInt(cheMsgBoxSetForeground.Tag), 0) Or _
        IIf(cheMsgBoxRTLReading.Checked, CInt(cheMsgBoxRTLReading.Tag), 0) Or _
        IIf(cheMsgBoxRight.Checked, CInt(cheMsgBoxRight.Tag), 0) Or _
        IIf(cheMsgBoxHelp.Checked, CInt(cheMsgBoxHelp.Tag), 0) Or _
        IIf(cheInformation.Checked, CInt(cheInformation.Tag), 0) Or _
        IIf(cheFatalException.Checked, CInt(cheFatalException.Tag), 0) Or _
        IIf(cheExclamation.Checked, CInt(cheExclamation.Tag), 0) Or _
        IIf(cheDefaultButton3.Checked, CInt(cheDefaultButton3.Tag), 0) Or _
        IIf(cheDefaultButton2.Checked, CInt(cheDefaultButton2.Tag), 0) Or _
        IIf(cheDefaultButton1.Checked, CInt(cheDefaultButton1.Tag), 0) Or _
        IIf(cheCritical.Checked, CInt(cheCritical.Tag), 0) Or _
        IIf(cheAbortRetryIgnore.Checked, CInt(cheAbortRetryIgnore.Tag), 0)

        ' The value is refreshed on every CheckedChanged of any listed box, so txtButtons always
        ' matches the current check marks.
        txtButtons.Text = iValue

    End Sub

    Private Sub buMostra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buMostra.Click
        Dim iRis As MsgBoxResult
        Dim frm As New frmMsgBox

        ' The form's properties are set by name through the thread-safe call helper.
        BaseApp.Current.ThreadSafeCalls.SetObjectProperty(frm, frm, "TitlePrompt", txtTitlePrompt.Text)
        BaseApp.Current.ThreadSafeCalls.SetObjectProperty(frm, frm, "TitleWIN", txtTitleWIN.Text)
        ' CInt throws when txtButtons is empty or not numeric, for example before any check box
        ' has changed.
        BaseApp.Current.ThreadSafeCalls.SetObjectProperty(frm, frm, "Buttons", CInt(txtButtons.Text))
        BaseApp.Current.ThreadSafeCalls.SetObjectProperty(frm, frm, "Prompt", txtPrompt.Text)


        ' ShowDialog returns a DialogResult, which is stored by its numeric value, so the text
        ' shown is the MsgBoxResult name for that number.
        iRis = frm.ShowDialog()
        MsgBox("E' stato premuto il tasto " + iRis.ToString)
    End Sub


    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        Dim fea As Framework.Users.frmEditorAutorizzazioni
        fea = New Framework.Users.frmEditorAutorizzazioni
        fea.Show()

    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick writes the time elapsed since dtTest into the button's caption.
        Button20.Text = BaseApp.TimeSpanDS(dtTest)
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        ' Clicking toggles the timer: starting it stores the start time in dtTest, and stopping it
        ' puts back the caption kept in the button's Tag, so Tag must hold the normal caption.
        If Timer1.Enabled Then
            Timer1.Enabled = False
            Button20.Text = Button20.Tag
        Else
            dtTest = Now
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub buSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buSearch.Click
        Dim se As New SQL.clSQLSearchEngine
        ' The page is reset to a status div and a content div, which eChangeStatus and
        ' eAppendResult look up by id.
        webSearch.DocumentText = "<div id=""status""><H1>Status</H1></div><div id=""content""></div>"
        se.ConnectionString = BaseApp.Current.ConnectionMan.MyConnection.ConnectionString
        se.SearchedText = txtSearch.Text
        ' The search reports progress and results through these two events, so both handlers are
        ' attached before Search starts.
        AddHandler se.eChangeStatus, AddressOf Me.eChangeStatus
        AddHandler se.eAppendResult, AddressOf Me.eAppendResult
        se.Search()

    End Sub
    Private Sub eChangeStatus(ByVal sStatus As String)
        ' DoEvents before and after the update lets the form process pending messages, so the
        ' label and the page repaint while the search runs.
        Application.DoEvents()
        labStatus.Text = sStatus
        webSearch.Document.Body.All("status").InnerHtml = "<h1>" & sStatus & "</h1>"
        Application.DoEvents()
    End Sub
    Private Sub eAppendResult(ByVal rowResult As DataRow)
        Dim el As PlainBrowser.HtmlElement, sb As New StringBuilder

        ' Each result rebuilds the whole content: the existing HTML is read back, a heading with
        ' the TabellaDS and CI columns plus the DS text is appended, and the total is written
        ' back. The work per result grows with the number of results already shown.
        el = webSearch.Document.Body.All("content")

        sb.Append(el.InnerHtml)
        sb.AppendFormat("<h2>{0}: {1}</h2>", rowResult("TabellaDS").ToString, rowResult("CI").ToString)
        sb.AppendLine(rowResult("DS").ToString)
        el.InnerHtml = sb.ToString
    End Sub
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click

        'These documents define simple scripting methods which we can use for testing in our test form.
        ' Note that there is no actual test routine in javascript. 
        ' Instead, the test is defined in .net (in a real app the code would be more complex)
        With webSearch
            .AllowWebBrowserDrop = False
            .IsWebBrowserContextMenuEnabled = False
            .WebBrowserShortcutsEnabled = False
            ' With the form as ObjectForScripting, window.external in the page reaches the form's
            ' public methods; the page button calls Test this way.
            .ObjectForScripting = Me

            .DocumentText = "<html><head>" & _
                            "<script>" & _
                            "function test(message) { alert(message); }" & _
                            "</script>" & _
                         "</head><body>" & _
                         "<button " & _
                         "onclick=""window.external.Test('called from script code')"" " & _
                         "> call client code from script code</button>" & _
                         "</body></html>"
        End With
    End Sub

    ''' <summary>
    ''' Public so that page script can call it through window.external; it shows the text passed in.
    ''' </summary>
    Public Sub Test(ByVal message As String)
        MessageBox.Show(message, "client code")
    End Sub
    ''' <summary>
    ''' Public like Test, so page script can call it through window.external; it returns a text with
    ''' the current time.
    ''' </summary>
    Public Function TEST2() As String
        Return "prova! " & Now.ToString
    End Function

    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click


        BaseApp.ShowDataSet(Nothing, True)
    End Sub

    Private Sub buEnsure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buEnsure.Click
        With Core.WinManager.WinMan.Current
            ' New Guid throws when txtGUID does not hold a GUID.
            .EnsureVisibleInTree(txtOggetto.Text, New Guid(txtGUID.Text), False, False)
        End With

    End Sub


    Private Sub buINIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buINIT.Click
        ' Binding PaneNodes shows each node's Text in the combo box. Selecting an item then sets
        ' pt.SelectedPaneNode through comSelPro_SelectedIndexChanged.
        comSelPro.ComboBox.DataSource = pt.PaneNodes
        comSelPro.ComboBox.DisplayMember = "Text"
    End Sub

    Private Sub comSelPro_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comSelPro.SelectedIndexChanged
        ' The selection can be empty, for example while the binding changes, so no node is set in
        ' that case.
        If comSelPro.SelectedItem IsNot Nothing Then
            pt.SelectedPaneNode = comSelPro.SelectedItem
        End If
    End Sub


    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        Dim msg As String
        msg = App.BaseApp.GetString("Stringa di prova")
        MsgBox(msg)
    End Sub


    Private treo As Core.UI.Tree.BaseOrderedTreeModel
    Private dsTest As Datasets.cemfuDataSet

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        ' treo and dsTest are created together on the first click. If Button28 has already created
        ' and filled dsTest, it is replaced here by an empty one.
        If treo Is Nothing Then
            dsTest = New Datasets.cemfuDataSet
            treo = New Core.UI.Tree.BaseOrderedTreeModel
        End If
        cIco = New Icons.clIconManager
        ' A new icon manager is created on every click; only the small image list is kept, and it
        ' is given to the state column.
        colStateIco.ImageList = cIco.CreateImageList("ArchivioIcona", enIconState.Normal, enIconSize.Small, True)
        cIco.CreateImageList("ArchivioIcona", enIconState.Normal, enIconSize.XLarge, True)

        tvTest.Model = treo

    End Sub

    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        If dsTest Is Nothing Then
            dsTest = New Datasets.cemfuDataSet
        End If
        Using ta As New Datasets.cemfuDataSetTableAdapters.FascicoloTecnicoTableAdapter
            ta.FillByMacchinaGUIDNull(dsTest.FascicoloTecnico)
        End Using

        Dim r As Datasets.cemfuDataSet.FascicoloTecnicoRow
        ' Delete on a row loaded by Fill only marks it Deleted and leaves it in Rows, so the loop
        ' can go on; rows with no localization or one other than EN are marked. AcceptChanges then
        ' removes them before the export.
        For Each r In dsTest.FascicoloTecnico.Rows
            If r.IsLocalizzazioneNull Then
                r.Delete()
            Else
                If r.Localizzazione <> "EN" Then
                    r.Delete()
                End If
            End If
        Next
        dsTest.AcceptChanges()
        ' The file is written with its schema, so it can be read back with its column types; an
        ' existing file at this fixed path is replaced.
        dsTest.WriteXml("C:\FascicoloTecnico.en.xml", XmlWriteMode.WriteSchema)
        MsgBox("Esportazione completata")
    End Sub

    Private Sub ProcessExit(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        Dim j As Object
        j = Jallavik.Framework.Data.JSON.JSON.Instance.Parse(txtJSONText.Text)
    End Sub

    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        Dim m As New Icons.clIconManager

        Dim g As frmAnimatedForm
        ' Capacity 2 for the two animation frames, both loaded at the 48 size.
        Dim imgs As New System.Collections.Generic.List(Of System.Drawing.Image)(2)
        imgs.Add(m.GetSingleResourceImage("PigF001", enIconSize.X48))
        imgs.Add(m.GetSingleResourceImage("PigF002", enIconSize.X48))
        g = New frmAnimatedForm(imgs)
        g.IncrementX = -1
        g.IncrementY = 1
        g.Show()

    End Sub

    Private Sub buShowTooltip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buShowTooltip.Click
        ' One tool tip for the button: a later click sets its text again.
        Static h As Html.HtmlToolTip

        If h Is Nothing Then h = New Html.HtmlToolTip
        h.UseFading = True
        h.UseAnimation = True
        h.OwnerDraw = True
        h.SetToolTip(buShowTooltip, txtJSONText.Text)
    End Sub

    Private Sub priGeneraIcone()
        Dim i As Integer, st As String
        ' Items are added in key order, with the key's position as the image index, so item N
        ' shows image N of the small library. The callers set LargeImageList to another library,
        ' whose images appear at the same indices.
        lisIcone.SmallImageList = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(enIconSize.Small)
        i = 0
        For Each st In lisIcone.SmallImageList.Images.Keys
            lisIcone.Items.Add(st, i)
            i += 1
        Next

    End Sub

    Private Sub X16ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X16ToolStripMenuItem.Click
        ' The list is cleared first so that regenerating does not add duplicate items; each size
        ' menu item follows the same steps and differs only in the library it assigns.
        lisIcone.Items.Clear()
        lisIcone.LargeImageList = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(enIconSize.Small)
        lisIcone.View = View.LargeIcon
        priGeneraIcone()
    End Sub

    Private Sub X24ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X24ToolStripMenuItem.Click
        lisIcone.Items.Clear()
        lisIcone.LargeImageList = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(enIconSize.Large)
        lisIcone.View = View.LargeIcon
        priGeneraIcone()
    End Sub

    Private Sub X32ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X32ToolStripMenuItem.Click
        lisIcone.Items.Clear()
        lisIcone.LargeImageList = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(enIconSize.XLarge)
        lisIcone.View = View.LargeIcon
        priGeneraIcone()
    End Sub

    Private Sub X48ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X48ToolStripMenuItem.Click
        lisIcone.Items.Clear()
        lisIcone.LargeImageList = Jallavik.Framework.UI.Icons.absIconManager.Current.Library(enIconSize.XHuge)
        lisIcone.View = View.LargeIcon
        priGeneraIcone()
    End Sub

End Class
