Imports Jallavik.Framework.App
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Datasets

''' <summary>
''' Esportazione della raccolta dei cartelli (norCartello, con le loro Statistiche) su file di
''' scambio (.CEM compresso, .XML), come frmExportNorma fa per una norma.
''' </summary>
Public Class frmExportRaccolta
    Implements IAppWinStyle

    ''' <summary>
    ''' Factory for the "cemfu" set, built with the application's folder; buOk_Click asks it for the
    ''' norCartello object that runs the export.
    ''' </summary>
    Protected factory As New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)
    ''' <summary>
    ''' Stays Nothing until the first OK click and is replaced on each click, so the progress
    ''' handler reads the command of the running export.
    ''' </summary>
    Private command As DataObjectCommandImpExp = Nothing

    Public ReadOnly Property TitleControls() As Control() Implements IAppWinStyle.TitleControls
        Get
            Return New Control() {panTitolo}
        End Get
    End Property

    ''' <summary>
    ''' Logs event 2602 with the exception and the target file, shows it, then marks the command
    ''' Aborted, which buOk_Click reads to skip the success event.
    ''' </summary>
    Private Sub command_ExceptionThrown(ByVal sender As DataObjectCommand, ByVal e As ExceptionThrownEventArgs)
        BaseApp.Current.EventMan.Generate(2602, e.Exception, txtFileName.Text)
        BaseApp.Current.EventMan.Display()
        sender.OperationState = enImpExpOperationState.Aborted
    End Sub

    Private Sub command_progress_ProgressChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Execute runs on the UI thread, so DoEvents is what lets the label repaint during the
        ' export; it also processes any other pending input meanwhile.
        labProgresso.Text = String.Format(BaseApp.GetString("Esportazione elementi in corso ({0}%)..."), command.Progress.GlobalProgress)
        Application.DoEvents()
    End Sub

    Private Sub buBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buBrowse.Click
        ' OK is enabled only after a non-empty file name is picked, so an export never starts
        ' without a target.
        If diaSave.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso Not String.IsNullOrEmpty(diaSave.FileName) Then
            txtFileName.Text = diaSave.FileName
            buOk.Enabled = True
        End If
    End Sub

    Private Sub buOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buOk.Click
        ' Disabled at once so a second click cannot start another command during the export;
        ' nothing here re-enables it, so another export needs a new browse.
        buOk.Enabled = False
        ' Tutti i cartelli: nessun KeyValue.
        command = New DataObjectCommandImpExp("ExportRaccolta", Nothing, "norCartello", "Statistiche")
        AddHandler command.ExceptionThrown, AddressOf command_ExceptionThrown
        AddHandler command.Progress.ProgressChanged, AddressOf command_progress_ProgressChanged
        command.FileName = txtFileName.Text
        command.dsExternal = New cemfuDataSet
        ' Filter index 1, the first entry of the CEM filter, writes compressed output; any other
        ' index writes uncompressed.
        command.isCompress = diaSave.FilterIndex = 1
        factory.Create("norCartello").Execute(command.dsExternal, command)
        ' AndAlso calls Generate(2601) only when the export was not aborted, and Display runs only
        ' when Generate returns True.
        If command.OperationState <> enImpExpOperationState.Aborted AndAlso BaseApp.Current.EventMan.Generate(2601, txtFileName.Text) Then
            BaseApp.Current.EventMan.Display()
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
        BaseApp.Current.ApplyStyle(Me)
        ' Scambio compresso o XML: la raccolta non va in e-book.
        diaSave.Filter = BaseApp.Current.GetDialogFilter("CEM")
        diaSave.FilterIndex = 1
        diaSave.AddExtension = True
        ' AddExtension appends the selected filter's extension when the user types a name without
        ' one.
        diaSave.FileName = BaseApp.GetDefaultFileName(BaseApp.GetString("Cartelli"), " ")
    End Sub

End Class
