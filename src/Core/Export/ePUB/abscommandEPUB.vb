Imports System.IO
Imports System.Xml.Linq
Imports ICSharpCode.SharpZipLib.Zip
Imports Jallavik.DataObjects.Library

Namespace Core.Export.ePUB

    ''' <summary>
    ''' Comando di export in e-book (EPUB 3): raccoglie le righe come l'export di scambio, poi scrive
    ''' uno zip con mimetype (non compresso, primo), META-INF/container.xml, il package .opf, la nav e
    ''' una pagina XHTML per elemento.
    ''' </summary>
    Public MustInherit Class abscommandEPUB
        Inherits DataObjectCommandImpExp

        ''' <summary>
        ''' XHTML namespace used by the page wrapper, the nav and the bodies built by GetCorpo.
        ''' Because all of them share it, the pages built by subclasses serialize without
        ''' conflicting default namespaces.
        ''' </summary>
        Private Shared ReadOnly nsX As XNamespace = "http://www.w3.org/1999/xhtml"

        Public Sub New(ByVal sName As String)
            MyBase.New(sName)
        End Sub

        Public Sub New(ByVal sName As String, ByVal oKeyValue As Object, ByVal ParamArray arrChildTables() As String)
            MyBase.New(sName, oKeyValue, arrChildTables)
        End Sub

        ''' <summary>
        ''' Le pagine del libro, in ordine: titolo e corpo (elementi XHTML).
        ''' </summary>
        Protected MustOverride Function GetPagine(ByVal ds As DataSet) As List(Of KeyValuePair(Of String, XElement()))

        ''' <summary>
        ''' The page list is read once, and everything else derives from it. The position i of each
        ''' page in the list becomes the manifest id "p" &amp; i, the spine idref, the nav link and
        ''' the zip entry name, so all four stay aligned only while they use the same index.
        ''' </summary>
        Protected Overrides Sub SaveFile(ByVal ds As DataSet)
            Dim lisPagine As List(Of KeyValuePair(Of String, XElement())) = GetPagine(ds)
            ' The title is the key of the first page. With no pages it is the output file name
            ' without extension, e.g. "C:\out\Libro.epub" gives "Libro", and the manifest and
            ' spine then hold only the nav.
            Dim sTitolo As String = If(lisPagine.Count > 0, lisPagine(0).Key, Path.GetFileNameWithoutExtension(FileName))
            Dim nsOPF As XNamespace = "http://www.idpf.org/2007/opf", nsDC As XNamespace = "http://purl.org/dc/elements/1.1/"
            Dim nsOPS As XNamespace = "http://www.idpf.org/2007/ops"

            ' The package's unique-identifier "uid" must match the id on dc:identifier. A new GUID
            ' is made on each run, so two exports of the same data get different identifiers. The
            ' modified date is UTC with literal T and Z, and the nav item carries properties="nav"
            ' to mark it as the table of contents.
            Dim xOPF As New XElement(nsOPF + "package", New XAttribute("version", "3.0"), New XAttribute("unique-identifier", "uid"),
                New XElement(nsOPF + "metadata", New XAttribute(XNamespace.Xmlns + "dc", nsDC),
                    New XElement(nsDC + "identifier", New XAttribute("id", "uid"), "urn:uuid:" & Guid.NewGuid().ToString),
                    New XElement(nsDC + "title", sTitolo),
                    New XElement(nsDC + "language", "it"),
                    New XElement(nsOPF + "meta", New XAttribute("property", "dcterms:modified"), Date.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ"))),
                New XElement(nsOPF + "manifest",
                    New XElement(nsOPF + "item", New XAttribute("id", "nav"), New XAttribute("href", "nav.xhtml"), New XAttribute("media-type", "application/xhtml+xml"), New XAttribute("properties", "nav")),
                    lisPagine.Select(Function(p, i) New XElement(nsOPF + "item", New XAttribute("id", "p" & i), New XAttribute("href", "p" & i & ".xhtml"), New XAttribute("media-type", "application/xhtml+xml")))),
                New XElement(nsOPF + "spine", lisPagine.Select(Function(p, i) New XElement(nsOPF + "itemref", New XAttribute("idref", "p" & i)))))

            ' The nav page goes through the same priPagina wrapper as the content pages. The epub
            ' prefix is declared on the nav element so that epub:type="toc" serializes, and each
            ' list entry links p{i}.xhtml with the page key as its text.
            Dim xNav As XElement = priPagina(sTitolo, {New XElement(nsX + "nav", New XAttribute(XNamespace.Xmlns + "epub", nsOPS), New XAttribute(nsOPS + "type", "toc"),
                New XElement(nsX + "h1", sTitolo),
                New XElement(nsX + "ol", lisPagine.Select(Function(p, i) New XElement(nsX + "li", New XElement(nsX + "a", New XAttribute("href", "p" & i & ".xhtml"), p.Key)))))})

            ' Zip64 is off, so every entry uses plain zip headers. The Using block closes the zip,
            ' writing its central directory, only after every entry has been written.
            Using zip As New ZipOutputStream(File.Create(FileName)) With {.UseZip64 = UseZip64.Off}
                '-- mimetype primo e non compresso
                Dim arrMime() As Byte = Text.Encoding.ASCII.GetBytes("application/epub+zip")
                ' A stored entry needs its size and CRC before its header is written, so the
                ' checksum is computed over the bytes first.
                Dim crc As New ICSharpCode.SharpZipLib.Checksum.Crc32()
                crc.Update(arrMime)
                ' mimetype goes first and uncompressed so its bytes sit at a fixed place at the
                ' start of the file, where readers look to recognise the format.
                zip.PutNextEntry(New ZipEntry("mimetype") With {.CompressionMethod = CompressionMethod.Stored, .Size = arrMime.Length, .Crc = crc.Value})
                zip.Write(arrMime, 0, arrMime.Length)
                ' container.xml points to OEBPS/content.opf, which must equal the entry name
                ' written just below.
                priScrivi(zip, "META-INF/container.xml", New XElement(XName.Get("container", "urn:oasis:names:tc:opendocument:xmlns:container"), New XAttribute("version", "1.0"),
                    New XElement(XName.Get("rootfiles", "urn:oasis:names:tc:opendocument:xmlns:container"),
                        New XElement(XName.Get("rootfile", "urn:oasis:names:tc:opendocument:xmlns:container"), New XAttribute("full-path", "OEBPS/content.opf"), New XAttribute("media-type", "application/oebps-package+xml")))))
                priScrivi(zip, "OEBPS/content.opf", xOPF)
                priScrivi(zip, "OEBPS/nav.xhtml", xNav)
                ' Same index as the manifest ids and nav links built above, so page i lands in
                ' p{i}.xhtml.
                For i As Integer = 0 To lisPagine.Count - 1
                    priScrivi(zip, "OEBPS/p" & i & ".xhtml", priPagina(lisPagine(i).Key, lisPagine(i).Value))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Minimal XHTML page: the title in head, and the given elements as the children of body.
        ''' </summary>
        Private Shared Function priPagina(ByVal sTitolo As String, ByVal arrCorpo() As XElement) As XElement
            Return New XElement(nsX + "html", New XElement(nsX + "head", New XElement(nsX + "title", sTitolo)), New XElement(nsX + "body", arrCorpo))
        End Function

        ''' <summary>
        ''' The entry keeps the default compression. Its bytes are the XML declaration text, a LF
        ''' and the serialized element, encoded as UTF-8 without a byte order mark. The XDocument
        ''' serves only to produce the declaration string.
        ''' </summary>
        Private Shared Sub priScrivi(ByVal zip As ZipOutputStream, ByVal sNome As String, ByVal x As XElement)
            zip.PutNextEntry(New ZipEntry(sNome))
            Dim arr() As Byte = Text.Encoding.UTF8.GetBytes(New XDocument(New XDeclaration("1.0", "utf-8", Nothing), x).Declaration.ToString & vbLf & x.ToString)
            zip.Write(arr, 0, arr.Length)
        End Sub

        ''' <summary>
        ''' Titolo di una riga: CI e Titolo (o DS) quando ci sono.
        ''' </summary>
        Protected Shared Function GetTitolo(ByVal r As DataRow) As String
            ' Collects up to two trimmed, non-blank values from CI, Titolo and DS in that order.
            ' For example, CI "M-01", a blank Titolo and DS "Pressa" give "M-01 - Pressa", and
            ' with none present the result is the table name.
            Dim lis As New List(Of String)
            For Each s As String In {"CI", "Titolo", "DS"}
                If r.Table.Columns.Contains(s) AndAlso Not r.IsNull(s) AndAlso r(s).ToString.Trim <> "" Then lis.Add(r(s).ToString.Trim)
                ' Stops after two values, so when CI and Titolo are both filled DS is ignored.
                If lis.Count = 2 Then Exit For
            Next
            Return If(lis.Count = 0, r.Table.TableName, String.Join(" - ", lis))
        End Function

        ''' <summary>
        ''' Corpo di una riga: intestazione di livello iLivello e i suoi dati di testo.
        ''' </summary>
        Protected Shared Function GetCorpo(ByVal r As DataRow, ByVal iLivello As Integer) As List(Of XElement)
            ' The heading level is clamped to 1..6, so 0 gives h1 and 8 gives h6. The heading text
            ' is the same one GetTitolo uses for the page key.
            Dim lis As New List(Of XElement) From {New XElement(nsX + ("h" & Math.Min(6, Math.Max(1, iLivello))), GetTitolo(r))}
            For Each c As DataColumn In r.Table.Columns
                ' Nulls, Guid and Byte() columns, and values that are blank after trimming are
                ' skipped. Every other column becomes one "Name: value" paragraph in table column
                ' order, with the untrimmed ToString value.
                If r.IsNull(c) OrElse c.DataType Is GetType(Guid) OrElse c.DataType Is GetType(Byte()) OrElse r(c).ToString.Trim = "" Then Continue For
                lis.Add(New XElement(nsX + "p", New XElement(nsX + "b", c.ColumnName & ": "), r(c).ToString))
            Next
            Return lis
        End Function

    End Class

End Namespace
