Imports System.IO

Namespace Core.Files.Sharing

    ''' <summary>
    ''' File sharing: il server di condivisione non c'e', i trasferimenti copiano i file fra la
    ''' cartella documenti del programma e la cartella condivisa del profilo di file sharing
    ''' (impostazioni FileSharingDocumenti e FileSharingCartella).
    ''' </summary>
    Public Class clFileSharingConnectionManager

        Private Shared mTraffic As clFileSharingTraffic

        ''' <summary>True quando il profilo indica una cartella condivisa.</summary>
        Public Shared ReadOnly Property IsSync() As Boolean
            Get
                Return Not String.IsNullOrEmpty(My.Settings.FileSharingCartella)
            End Get
        End Property

        ''' <summary>Cartella documenti locale; senza impostazione, Documenti\Jallavik Macchine.</summary>
        Public Shared ReadOnly Property CartellaDocumenti() As String
            Get
                If Not String.IsNullOrEmpty(My.Settings.FileSharingDocumenti) Then Return My.Settings.FileSharingDocumenti
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Jallavik Macchine")
            End Get
        End Property

        ''' <summary>Creato al primo uso; con il profilo impostato accoda subito la sincronizzazione.</summary>
        Public Shared ReadOnly Property Traffic() As clFileSharingTraffic
            Get
                If mTraffic Is Nothing Then
                    mTraffic = New clFileSharingTraffic
                    If IsSync Then mTraffic.Sincronizza(CartellaDocumenti, My.Settings.FileSharingCartella)
                End If
                Return mTraffic
            End Get
        End Property
    End Class

    Public Enum enStatoTrasferimento As Byte
        InCorso = 4
        Completato = 5
        InPausa = 6
        Errore = 7
    End Enum

    ''' <summary>
    ''' Trasferimenti (tabella Traffic): a ogni tick del timer ogni trasferimento in corso copia il
    ''' blocco successivo, cosi' pausa e ripresa non perdono nulla.
    ''' </summary>
    Public Class clFileSharingTraffic
        Private Const BLOCCO As Integer = 65536

        Private ReadOnly ds As New DataSet("FileSharing")
        Private WithEvents tmrCopia As New Timer With {.Interval = 100}

        Public Property Selected() As DataRow
        Public Property ShowDownloadDelegate() As Action(Of Guid)
        Public Property ShowUploadDelegate() As Action(Of Guid)

        Friend Sub New()
            Dim tb As DataTable = ds.Tables.Add("Traffic")
            tb.Columns.Add("GUID", GetType(Guid))
            tb.Columns.Add("File", GetType(String))
            tb.Columns.Add("Upload", GetType(Boolean))
            tb.Columns.Add("State", GetType(Byte))
            tb.Columns.Add("Progresso", GetType(Integer))
            tb.Columns.Add("Dimensione", GetType(Long))
            tb.Columns.Add("Trasferiti", GetType(Long))
            tb.Columns.Add("Origine", GetType(String))
            tb.Columns.Add("Destinazione", GetType(String))
            tb.PrimaryKey = New DataColumn() {tb.Columns("GUID")}
        End Sub

        Public ReadOnly Property DataSource() As DataSet
            Get
                Return ds
            End Get
        End Property

        ''' <summary>
        ''' Accoda l'upload dei file che mancano o sono piu' vecchi nella cartella condivisa e il
        ''' download di quelli che mancano o sono piu' vecchi in quella locale.
        ''' </summary>
        Public Sub Sincronizza(ByVal sLocale As String, ByVal sCondivisa As String)
            ' una cartella condivisa che non si raggiunge non ha nulla da sincronizzare
            If Not Directory.Exists(sCondivisa) Then Return
            Directory.CreateDirectory(sLocale)
            For Each sFile As String In Directory.GetFiles(sLocale)
                Dim sAltro As String = Path.Combine(sCondivisa, Path.GetFileName(sFile))
                If Not File.Exists(sAltro) OrElse priPiuRecente(sFile, sAltro) Then priAccoda(sFile, sAltro, True)
            Next
            For Each sFile As String In Directory.GetFiles(sCondivisa)
                Dim sAltro As String = Path.Combine(sLocale, Path.GetFileName(sFile))
                If Not File.Exists(sAltro) OrElse priPiuRecente(sFile, sAltro) Then priAccoda(sFile, sAltro, False)
            Next
        End Sub

        ''' <summary>
        ''' True quando sFile e' stato modificato dopo sAltro: ore che differiscono meno di quanto il file
        ''' system le tiene (2 secondi sulla FAT; Mono ne imposta solo i microsecondi) sono la stessa.
        ''' </summary>
        Private Shared Function priPiuRecente(ByVal sFile As String, ByVal sAltro As String) As Boolean
            Return File.GetLastWriteTimeUtc(sFile) - File.GetLastWriteTimeUtc(sAltro) >= TimeSpan.FromSeconds(2)
        End Function

        Private Sub priAccoda(ByVal sOrigine As String, ByVal sDestinazione As String, ByVal boUpload As Boolean)
            Dim tb As DataTable = ds.Tables("Traffic")
            For Each r As DataRow In tb.Rows
                If CStr(r("Origine")) = sOrigine AndAlso CByte(r("State")) <> enStatoTrasferimento.Completato Then Return
            Next
            Dim g As Guid = Guid.NewGuid
            tb.Rows.Add(g, Path.GetFileName(sOrigine), boUpload, CByte(enStatoTrasferimento.InCorso), 0, New FileInfo(sOrigine).Length, 0L, sOrigine, sDestinazione)
            tmrCopia.Start()
            Dim dlg As Action(Of Guid) = If(boUpload, ShowUploadDelegate, ShowDownloadDelegate)
            If Not dlg Is Nothing Then dlg(g)
        End Sub

        ''' <summary>Riprende (o riavvia dopo un errore) il trasferimento selezionato.</summary>
        Public Sub Start()
            If Selected Is Nothing OrElse CByte(Selected("State")) = enStatoTrasferimento.Completato Then Return
            Selected("State") = CByte(enStatoTrasferimento.InCorso)
            tmrCopia.Start()
        End Sub

        Public Sub Pause()
            If Selected Is Nothing OrElse CByte(Selected("State")) <> enStatoTrasferimento.InCorso Then Return
            Selected("State") = CByte(enStatoTrasferimento.InPausa)
        End Sub

        Public Sub PauseAll()
            For Each r As DataRow In ds.Tables("Traffic").Rows
                If CByte(r("State")) = enStatoTrasferimento.InCorso Then r("State") = CByte(enStatoTrasferimento.InPausa)
            Next
        End Sub

        ''' <summary>Copia un blocco di ogni trasferimento in corso.</summary>
        Public Sub Avanza()
            Dim boAttivi As Boolean = False
            For Each r As DataRow In ds.Tables("Traffic").Rows
                If CByte(r("State")) <> enStatoTrasferimento.InCorso Then Continue For
                Try
                    Dim lFatti As Long = CLng(r("Trasferiti"))
                    Dim buf(BLOCCO - 1) As Byte
                    Dim n As Integer
                    Using src As New FileStream(CStr(r("Origine")), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        src.Seek(lFatti, SeekOrigin.Begin)
                        n = src.Read(buf, 0, BLOCCO)
                    End Using
                    Using dst As New FileStream(CStr(r("Destinazione")), If(lFatti = 0, FileMode.Create, FileMode.Open), FileAccess.Write)
                        dst.SetLength(lFatti)
                        dst.Seek(lFatti, SeekOrigin.Begin)
                        dst.Write(buf, 0, n)
                    End Using
                    lFatti += n
                    r("Trasferiti") = lFatti
                    If n = 0 OrElse lFatti >= CLng(r("Dimensione")) Then
                        r("Progresso") = 100
                        r("State") = CByte(enStatoTrasferimento.Completato)
                        ' la copia prende l'ora di modifica dell'originale, o la prossima sincronizzazione la rimanda indietro
                        File.SetLastWriteTimeUtc(CStr(r("Destinazione")), File.GetLastWriteTimeUtc(CStr(r("Origine"))))
                    Else
                        r("Progresso") = CInt(lFatti * 100 \ CLng(r("Dimensione")))
                        boAttivi = True
                    End If
                Catch ex As Exception
                    r("State") = CByte(enStatoTrasferimento.Errore)
                End Try
            Next
            If Not boAttivi Then tmrCopia.Stop()
        End Sub

        Private Sub tmrCopia_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrCopia.Tick
            Avanza()
        End Sub
    End Class

End Namespace
