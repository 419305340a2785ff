' Stand-in for the maker's framework (Jallavik.Framework.UI.Reports.absReportMan): the report manager.
' The report designer's engine can't be had, so a report is laid out plainly, drawn alike for the printer
' (a PrintDocument) and for the preview (its pages as images):
' its title, then for each of its tables the column titles and the rows of DataSetSource that the
' RecordSelectionFormula keeps. The reports themselves (title, tables, columns) come from the
' derived class.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text.RegularExpressions
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.UI.Reports

    Public MustInherit Class absReportMan

        Public Property NomeClasse() As String = String.Empty
        Public Property DataSetSource() As DataSet
        ''' <summary>
        ''' Termini {Tabella.Colonna} = 'valore' uniti da OR: di una tabella che vi compare si stampano
        ''' solo le righe che soddisfano uno dei suoi termini.
        ''' </summary>
        Public Property RecordSelectionFormula() As String = String.Empty
        Public Property CustomFormatEnabled() As Boolean = False
        ''' <summary>
        ''' Nome del metodo che formatta i testi stampati quando CustomFormatEnabled e' True.
        ''' </summary>
        Public Property ReportFormatMethod() As String = String.Empty

        Private dicTraduzioni As Dictionary(Of String, String)

        ''' <summary>
        ''' I report di questo gestore, uno per riga: NomeClasse, Titolo (nella lingua del gestore) e
        ''' Tabelle ("Tabella(Colonna, Colonna, TabellaPadre.Colonna); Tabella(...)").
        ''' </summary>
        Protected MustOverride Function GetReports() As DataTable

        ''' <summary>
        ''' La tabella di traduzione dei testi e la sua colonna con la traduzione: un testo stampato che
        ''' compare in un'altra colonna di una riga (la chiave, il testo originale) diventa la traduzione.
        ''' </summary>
        Public Sub SetReportMethodParameters(ByVal dtTable As DataTable, ByVal sColumn As String)
            dicTraduzioni = New Dictionary(Of String, String)
            If dtTable Is Nothing OrElse Not dtTable.Columns.Contains(sColumn) Then Return
            For Each r As DataRow In dtTable.Rows
                If r.IsNull(sColumn) Then Continue For
                For Each c As DataColumn In dtTable.Columns
                    If c.ColumnName <> sColumn AndAlso Not r.IsNull(c) AndAlso Not dicTraduzioni.ContainsKey(r(c).ToString) Then
                        dicTraduzioni.Add(r(c).ToString, r(sColumn).ToString)
                    End If
                Next
            Next
        End Sub

        Public Overridable Function JallavikTranslateReport(ByVal sText As String) As String
            Dim s As String = Nothing
            If dicTraduzioni IsNot Nothing AndAlso dicTraduzioni.TryGetValue(sText, s) AndAlso s <> String.Empty Then Return s
            Return sText
        End Function

        Private Function priFormatta(ByVal o As Object) As String
            Dim s As String
            If o Is Nothing OrElse o Is DBNull.Value Then
                s = String.Empty
            ElseIf TypeOf o Is Date Then
                s = CDate(o).ToShortDateString
            Else
                s = o.ToString
            End If
            If CustomFormatEnabled AndAlso ReportFormatMethod <> String.Empty AndAlso s <> String.Empty Then
                s = CStr(CallByName(Me, ReportFormatMethod, CallType.Method, s))
            End If
            Return s
        End Function

        ''' <summary>
        ''' Il report NomeClasse disposto in righe: la prima e' il titolo; per ogni tabella una riga
        ''' di intestazione (che inizia con "#") e le righe tenute dalla formula.
        ''' </summary>
        Friend Function Righe() As List(Of String())
            Dim lis As New List(Of String())
            Dim rR() As DataRow = GetReports.Select(String.Format("NomeClasse = '{0}'", NomeClasse.Replace("'", "''")))
            If rR.Length = 0 OrElse DataSetSource Is Nothing Then Return lis
            lis.Add(New String() {priFormatta(rR(0)("Titolo"))})

            ' i termini della formula, per tabella
            Dim dicTermini As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
            For Each m As Match In Regex.Matches(If(RecordSelectionFormula, String.Empty), "\{(\w+)\.(\w+)\}\s*=\s*'([^']*)'")
                If Not dicTermini.ContainsKey(m.Groups(1).Value) Then dicTermini.Add(m.Groups(1).Value, New List(Of String()))
                dicTermini(m.Groups(1).Value).Add(New String() {m.Groups(2).Value, m.Groups(3).Value})
            Next

            For Each m As Match In Regex.Matches(rR(0)("Tabelle").ToString, "(\w+)\(([^)]*)\)")
                Dim dt As DataTable = DataSetSource.Tables(m.Groups(1).Value)
                If dt Is Nothing Then Continue For
                Dim sCol() As String = m.Groups(2).Value.Split(","c).Select(Function(c) c.Trim).ToArray
                lis.Add(sCol.Select(Function(c) "#" & priFormatta(BaseApp.GetString(c.Substring(c.IndexOf("."c) + 1)))).ToArray)
                For Each r As DataRow In dt.Rows
                    If r.RowState = DataRowState.Deleted Then Continue For
                    Dim lisT As List(Of String()) = Nothing
                    If dicTermini.TryGetValue(dt.TableName, lisT) AndAlso Not lisT.Any(Function(t) dt.Columns.Contains(t(0)) AndAlso String.Equals(r(t(0)).ToString, t(1), StringComparison.OrdinalIgnoreCase)) Then Continue For
                    lis.Add(sCol.Select(Function(c) priFormatta(priValore(r, c))).ToArray)
                Next
            Next
            Return lis
        End Function

        ' una colonna della riga, o "TabellaPadre.Colonna" della riga padre
        Private Shared Function priValore(ByVal r As DataRow, ByVal sCol As String) As Object
            Dim i As Integer = sCol.IndexOf("."c)
            If i < 0 Then Return If(r.Table.Columns.Contains(sCol), r(sCol), Nothing)
            For Each rel As DataRelation In r.Table.ParentRelations
                If String.Equals(rel.ParentTable.TableName, sCol.Substring(0, i), StringComparison.OrdinalIgnoreCase) Then
                    Dim p As DataRow = r.GetParentRow(rel)
                    If p IsNot Nothing Then Return priValore(p, sCol.Substring(i + 1))
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Chiede quale report della categoria usare; rende il suo NomeClasse, o "" se annullato.
        ''' </summary>
        Public Function ChooseReport(ByVal owner As IWin32Window) As String
            Dim dt As DataTable = GetReports()
            Using f As New Form, lb As New ListBox, buOK As New Button, buAnnulla As New Button
                f.Text = BaseApp.GetString("Scegli il report")
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.StartPosition = FormStartPosition.CenterParent
                f.MinimizeBox = False : f.MaximizeBox = False : f.ShowInTaskbar = False
                f.ClientSize = New Size(360, 240)
                lb.SetBounds(8, 8, 344, 190)
                lb.DisplayMember = "Titolo"
                lb.ValueMember = "NomeClasse"
                lb.DataSource = dt
                buOK.Text = BaseApp.GetString("OK") : buOK.DialogResult = DialogResult.OK : buOK.SetBounds(196, 206, 75, 26)
                buAnnulla.Text = BaseApp.GetString("Annulla") : buAnnulla.DialogResult = DialogResult.Cancel : buAnnulla.SetBounds(277, 206, 75, 26)
                f.Controls.AddRange(New Control() {lb, buOK, buAnnulla})
                f.AcceptButton = buOK : f.CancelButton = buAnnulla
                AddHandler lb.DoubleClick, Sub() f.DialogResult = DialogResult.OK
                If f.ShowDialog(owner) = DialogResult.OK AndAlso lb.SelectedValue IsNot Nothing Then Return lb.SelectedValue.ToString
            End Using
            Return String.Empty
        End Function

        ' disegna in r le righe da iRiga in poi, finche' ci stanno; rende True se ne restano altre
        Private Function priDisegna(ByVal gr As Graphics, ByVal r As Rectangle, ByVal lis As List(Of String()), ByRef iRiga As Integer) As Boolean
            Dim y As Single = r.Top
            Using fT As New Font("Arial", 14, FontStyle.Bold), fH As New Font("Arial", 9, FontStyle.Bold), fN As New Font("Arial", 9), sf As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                While iRiga < lis.Count
                    Dim c() As String = lis(iRiga)
                    Dim f As Font = If(iRiga = 0, fT, If(c.Length > 0 AndAlso c(0).StartsWith("#"), fH, fN))
                    Dim h As Single = f.GetHeight(gr) + 4
                    If y + h > r.Bottom AndAlso y > r.Top Then Return True
                    Dim w As Single = If(iRiga = 0, r.Width, r.Width / Math.Max(c.Length, 1))
                    For i As Integer = 0 To c.Length - 1
                        gr.DrawString(If(f Is fH, c(i).Substring(1), c(i)), f, Brushes.Black, New RectangleF(r.Left + i * w, y, w - 4, h), sf)
                    Next
                    y += If(iRiga = 0, h * 1.5F, h)
                    iRiga += 1
                End While
            End Using
            Return False
        End Function

        ' il documento da stampare, su piu' pagine
        Private Function priDocumento(ByVal lis As List(Of String())) As PrintDocument
            Dim doc As New PrintDocument
            Dim iRiga As Integer = 0
            doc.DocumentName = If(lis.Count > 0, lis(0)(0), NomeClasse)
            AddHandler doc.BeginPrint, Sub() iRiga = 0
            AddHandler doc.PrintPage, Sub(sender As Object, e As PrintPageEventArgs) e.HasMorePages = priDisegna(e.Graphics, e.MarginBounds, lis, iRiga)
            Return doc
        End Function

        ''' <summary>
        ''' Mostra le pagine del report (A4, disegnate come nella stampa).
        ''' </summary>
        Public Function PrintPreview(ByVal owner As IWin32Window) As Boolean
            Dim lis As List(Of String()) = Righe()
            If lis.Count = 0 Then Return False
            Using f As New Form, pan As New FlowLayoutPanel
                f.Text = lis(0)(0)
                f.Size = New Size(900, 700)
                f.StartPosition = FormStartPosition.CenterParent
                f.ShowInTaskbar = False
                pan.Dock = DockStyle.Fill
                pan.AutoScroll = True
                pan.BackColor = Color.Gray
                f.Controls.Add(pan)
                Dim iRiga As Integer = 0
                Dim boAltre As Boolean = True
                While boAltre
                    Dim bmp As New Bitmap(827, 1169)
                    Using gr As Graphics = Graphics.FromImage(bmp)
                        gr.Clear(Color.White)
                        boAltre = priDisegna(gr, New Rectangle(100, 100, 627, 969), lis, iRiga)
                    End Using
                    pan.Controls.Add(New PictureBox With {.Image = bmp, .Size = bmp.Size, .Margin = New Padding(12)})
                End While
                f.ShowDialog(owner)
            End Using
            Return True
        End Function

        Public Function PrintReport() As Boolean
            Dim lis As List(Of String()) = Righe()
            If lis.Count = 0 Then Return False
            Using dlg As New PrintDialog
                dlg.Document = priDocumento(lis)
                dlg.UseEXDialog = True
                If dlg.ShowDialog = DialogResult.OK Then
                    ' no printer (Mono: "No printers are installed"): the failure is the program's message
                    Try
                        dlg.Document.Print()
                    Catch ex As InvalidPrinterException
                        BaseApp.Current.EventMan.Generate(ex)
                        BaseApp.Current.EventMan.Display()
                        Return False
                    End Try
                    Return True
                End If
            End Using
            Return False
        End Function

        ''' <summary>
        ''' Scrive il report in un file di testo delimitato (tabulazioni o CSV).
        ''' </summary>
        Public Function ExportReport(ByVal owner As IWin32Window) As Boolean
            Dim lis As List(Of String()) = Righe()
            If lis.Count = 0 Then Return False
            Using dlg As New SaveFileDialog
                dlg.Filter = BaseApp.GetString("Testo delimitato da tabulazioni") & " (*.txt)|*.txt|CSV (*.csv)|*.csv"
                dlg.FileName = NomeClasse
                If dlg.ShowDialog(owner) <> DialogResult.OK Then Return False
                Dim bCsv As Boolean = dlg.FileName.EndsWith(".csv", StringComparison.OrdinalIgnoreCase)
                Using sw As New StreamWriter(dlg.FileName, False, System.Text.Encoding.UTF8)
                    For Each c As String() In lis
                        Dim s() As String = c.Select(Function(x) If(x.StartsWith("#"), x.Substring(1), x)).ToArray
                        If bCsv Then
                            sw.WriteLine(String.Join(";", s.Select(Function(x) """" & x.Replace("""", """""") & """")))
                        Else
                            sw.WriteLine(String.Join(vbTab, s.Select(Function(x) x.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))))
                        End If
                    Next
                End Using
            End Using
            Return True
        End Function

    End Class

End Namespace
