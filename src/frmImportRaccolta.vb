Imports Jallavik.Framework.App
Imports Jallavik.DataObjects.Library
Imports Jallavik.Macchine.Datasets

''' <summary>
''' Importazione della raccolta dei cartelli da file di scambio, come frmImportNorma fa per una
''' norma: tutti i cartelli del file, con il dialogo dei conflitti frmImportMessage e la simulazione.
''' </summary>
Public Class frmImportRaccolta
    Implements IAppWinStyle

    ''' <summary>
    ''' Factory for the "cemfu" set; buOk_Click asks it for the norCartello object that performs the
    ''' import.
    ''' </summary>
    Protected factory As New DataObjectFactory("cemfu", My.Application.Info.DirectoryPath)
    ''' <summary>
    ''' Supplied by the caller and shared with it: its events are hooked in New and unhooked in
    ''' FormClosed, and the caller can read the outcome through InternalCommand once the dialog
    ''' closes.
    ''' </summary>
    Private cmdInternalCommand As DataObjectCommandImpExp
    Private frmMessage As frmImportMessage

    Public ReadOnly Property InternalCommand() As DataObjectCommandImpExp
        Get
            Return cmdInternalCommand
        End Get
    End Property

    Protected ReadOnly Property FormMessage() As frmImportMessage
        Get
            ' Created on the first conflict and reused for later ones, so each prompt starts from
            ' the choice passed in through UserFeedback.
            If frmMessage Is Nothing Then frmMessage = New frmImportMessage()
            Return frmMessage
        End Get
    End Property

    Public ReadOnly Property TitleControls() As Control() Implements IAppWinStyle.TitleControls
        Get
            Return New Control() {panTitolo}
        End Get
    End Property

    Public Sub New(ByVal refCommand As DataObjectCommandImpExp)
        InitializeComponent()
        BaseApp.Current.ApplyStyle(Me)
        cmdInternalCommand = refCommand
        ' The handlers hang on the caller's command, so FormClosed must remove them or later use
        ' of that command would keep calling this form.
        AddHandler InternalCommand.ExceptionThrown, AddressOf command_ExceptionThrown
        AddHandler InternalCommand.RequestUserFeedBack, AddressOf command_RequestUserFeedBack
        diaOpen.Filter = BaseApp.Current.GetDialogFilter("CEM")
        diaOpen.FilterIndex = 1
    End Sub

    Private Sub command_ExceptionThrown(ByVal sender As DataObjectCommand, ByVal e As ExceptionThrownEventArgs)
        BaseApp.Current.EventMan.Generate(2702, e.Exception, InternalCommand.FileName)
        BaseApp.Current.EventMan.Display()
        ' Failed is the state buOk_Click checks to suppress the success event 2701.
        InternalCommand.OperationState = enImpExpOperationState.Failed
    End Sub

    Private Sub command_RequestUserFeedBack(ByVal sender As Object, ByVal e As RequestUserFeedBackEventArgs)
        ' The command's current choice goes in first, then Init receives the data from the file
        ' and from the database for the conflicting item.
        FormMessage.UserFeedback = e.UserFeedBack
        FormMessage.Init(e.ExternalData, e.DatabaseData)
        If FormMessage.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            e.SkipFeedBack = FormMessage.SkipWindows
            e.UserFeedBack = FormMessage.UserFeedback
        Else
            ' Closing the conflict dialog without OK marks the command both failed and canceled,
            ' so buOk_Click then skips event 2701.
            InternalCommand.OperationState = enImpExpOperationState.Failed
            InternalCommand.Canceled = True
        End If
    End Sub

    Private Sub buBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buBrowse.Click
        If diaOpen.ShowDialog() <> Windows.Forms.DialogResult.OK OrElse String.IsNullOrEmpty(diaOpen.FileName) Then Return
        txtFileName.Text = diaOpen.FileName
        ' Compression follows the filter used to open the file: index 1 reads it as compressed,
        ' matching the export, which compresses with index 1.
        InternalCommand.isCompress = diaOpen.FilterIndex = 1
        priPreview()
    End Sub

    Private Sub priPreview()
        ' OK stays off unless the file loads, passes the version check against an empty
        ' cemfuDataSet, and holds at least one element.
        buOk.Enabled = False
        ' The same command serves every browse, so its external data set, file name and loaded
        ' flag are reset before each preview.
        InternalCommand.dsExternal = New cemfuDataSet
        InternalCommand.FileName = txtFileName.Text
        InternalCommand.isLoaded = False
        If Not InternalCommand.LoadFile() Then
            labFileError.Text = BaseApp.GetString("Non è stato possibile caricare il file.")
        ElseIf Not InternalCommand.CheckVersion(New cemfuDataSet) Then
            labFileError.Text = BaseApp.GetString("Il formato o la versione del file non è valido.")
        Else
            ' Example: a valid file with 0 elements shows the count 0 but leaves OK disabled.
            labFileError.Text = String.Format(BaseApp.GetString("Il file è valido. In totale il file contiene {0} elementi."), InternalCommand.Progress.ItemCount)
            buOk.Enabled = InternalCommand.Progress.ItemCount > 0
        End If
    End Sub

    Private Sub buOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buOk.Click
        buOk.Enabled = False
        InternalCommand.IsSimulation = cheSimulation.Checked
        InternalCommand.KeyValue = Nothing
        ' This data set is temporary and disposed when Execute returns, while the file's content
        ' stays in InternalCommand.dsExternal, loaded by priPreview.
        Using ds As New cemfuDataSet
            factory.Create("norCartello").Execute(ds, InternalCommand)
        End Using
        ' AndAlso calls Generate(2701) only when the import did not fail, and Display runs only
        ' when Generate returns True.
        If InternalCommand.OperationState <> enImpExpOperationState.Failed AndAlso BaseApp.Current.EventMan.Generate(2701) Then
            BaseApp.Current.EventMan.Display()
        End If
        ' The dialog returns OK even after a failure or a simulation, so the caller tells them
        ' apart through InternalCommand.OperationState and IsSimulation.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmImportRaccolta_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Detaches from the shared command so its later events no longer reach this form.
        RemoveHandler InternalCommand.ExceptionThrown, AddressOf command_ExceptionThrown
        RemoveHandler InternalCommand.RequestUserFeedBack, AddressOf command_RequestUserFeedBack
    End Sub

End Class
