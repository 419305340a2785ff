' Shows the file transfers held by clFileSharingConnectionManager.Traffic in a dockable window and
' lets the user start or pause them. On load, the form takes the shared DataSet from Traffic,
' binds its "Traffic" table to the grid, and filters rows by the selected tab: uploads, downloads
' or everything. Selecting a grid row writes that row into Traffic.Selected, and the Play and
' Pause buttons act on that row. The constructor registers ShowUpload and ShowDownload as
' delegates on Traffic. FormClosing clears those delegates and unbinds the grid.
Imports Jallavik.Macchine.Core.Files.Sharing

Public Class frmFileSharing

#Region " Variables "

    ''' <summary>
    ''' Assigned only in Load from Traffic.DataSource and is Nothing before that, so DataSource and
    ''' buPlayAll_Click rely on Load having run first.
    ''' </summary>
    Private dsDatasource As DataSet

#End Region

#Region " DockWindow "

    Private Sub FloatingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFloating.Click
        Me.DockState = Jallavik.Framework.UI.Docking.DockState.Float
    End Sub

    Private Sub DockableToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDockable.Click
        ' Puts the window back into its hinted dock position rather than onto a fixed side.
        Me.DockState = Me.ShowHint
    End Sub

    Private Sub HideToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHide.Click
        Me.Hide()
    End Sub

    Private Sub AutoHideToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAutoHide.Click
        ' Only the four plain docked sides have an auto-hide counterpart; for example DockLeft
        ' becomes DockLeftAutoHide, while Float, Document or an already auto-hidden state falls to
        ' Case Else and stays as it is.
        Select Case Me.DockState
            Case Jallavik.Framework.UI.Docking.DockState.DockBottom
                Me.DockState = Jallavik.Framework.UI.Docking.DockState.DockBottomAutoHide
            Case Jallavik.Framework.UI.Docking.DockState.DockLeft
                Me.DockState = Jallavik.Framework.UI.Docking.DockState.DockLeftAutoHide
            Case Jallavik.Framework.UI.Docking.DockState.DockRight
                Me.DockState = Jallavik.Framework.UI.Docking.DockState.DockRightAutoHide
            Case Jallavik.Framework.UI.Docking.DockState.DockTop
                Me.DockState = Jallavik.Framework.UI.Docking.DockState.DockTopAutoHide
            Case Else
        End Select
    End Sub

    Private Sub TabbedDocumentToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTabbedDocument.Click
        Me.DockState = Jallavik.Framework.UI.Docking.DockState.Document
    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property DataSource() As System.Data.DataSet
        Get
            Return Me.dsDatasource
        End Get
    End Property

#End Region

#Region " Delegates "

    ''' <summary>
    ''' Reached through Traffic.ShowUploadDelegate. The Guid is not used; the method activates the
    ''' window if it is hidden and selects the upload page, and the resulting SelectedTabChanged
    ''' event reapplies the row filter.
    ''' </summary>
    Public Sub ShowUpload(ByVal gGUID As Guid)
        If Not Me.Visible Then
            Me.Activate()
        End If
        Me.tabFilter.SelectedTab = Me.pagUpload
    End Sub

    Public Sub ShowDownload(ByVal gGUID As Guid)
        If Not Me.Visible Then
            Me.Activate()
        End If
        Me.tabFilter.SelectedTab = Me.pagDownload
    End Sub

#End Region

#Region " WorkArounds "

    ''' <summary>
    ''' Maps the current tab to a filter on the Upload column: the download page keeps rows with
    ''' Upload = False, the upload page keeps rows with Upload = True, and any other tab clears the
    ''' filter so every transfer is shown.
    ''' </summary>
    Private Sub priApplicaFiltro()
        If Me.tabFilter.SelectedTab Is Me.pagDownload Then
            Me.grdTransfer.BindingSourceFilter = " Upload = False "
        ElseIf Me.tabFilter.SelectedTab Is Me.pagUpload Then
            Me.grdTransfer.BindingSourceFilter = " Upload = True "
        Else
            Me.grdTransfer.BindingSourceFilter = String.Empty
        End If
    End Sub

#End Region

#Region " Ereditarietà "

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' Closing the window hides it rather than destroying it, so the same instance is reused
        ' when the window is shown again.
        Me.HideOnClose = True
        ' From here on Traffic can call back into this form to bring the upload or download page
        ' forward.
        clFileSharingConnectionManager.Traffic.ShowDownloadDelegate = AddressOf ShowDownload
        clFileSharingConnectionManager.Traffic.ShowUploadDelegate = AddressOf ShowUpload
    End Sub

    Private Sub frmFileSharing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Detaches both callbacks and the grid's binding to the shared data set, so Traffic holds
        ' no references into this form after it closes.
        clFileSharingConnectionManager.Traffic.ShowDownloadDelegate = Nothing
        clFileSharingConnectionManager.Traffic.ShowUploadDelegate = Nothing
        Me.grdTransfer.SetDataSource(Nothing, String.Empty)
    End Sub

    Private Sub frmFileSharing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.dsDatasource = clFileSharingConnectionManager.Traffic.DataSource
        Me.grdTransfer.ColumnIconVisible = True
        Me.grdTransfer.ColumnRadioVisible = False
        Me.grdTransfer.ColumnCheckVisible = False
        Me.grdTransfer.GridLines = False
        ' Binding, filtering and owner drawing happen only when the saved "FILESHARING.TRAFFIC"
        ' layout loads; if LoadLayout returns False, the grid stays unbound and empty.
        If Me.grdTransfer.LoadLayout("FILESHARING.TRAFFIC") Then
            Me.grdTransfer.SetDataSource(Me.dsDatasource, "Traffic")
            priApplicaFiltro()
            Me.grdTransfer.OwnerDraw = True
        End If
    End Sub

    Private Sub frmFileSharing_DockStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DockStateChanged
        ' Unchecks every check-on-click menu item first, so at most one state item ends up
        ' checked; a dock state that matches none of the cases below leaves them all unchecked.
        Dim oToolItem As ToolStripItem
        For Each oToolItem In Me.ContextMenuDock.Items
            If TypeOf oToolItem Is ToolStripMenuItem Then
                Dim oMenu As ToolStripMenuItem = oToolItem
                If oMenu.CheckOnClick Then
                    oMenu.Checked = False
                End If
            End If
        Next
        Select Case Me.DockState
            Case Jallavik.Framework.UI.Docking.DockState.Document
                Me.mnuTabbedDocument.Checked = True
            Case Jallavik.Framework.UI.Docking.DockState.Float
                Me.mnuFloating.Checked = True
            Case Jallavik.Framework.UI.Docking.DockState.DockBottomAutoHide, _
                Jallavik.Framework.UI.Docking.DockState.DockLeftAutoHide, _
                Jallavik.Framework.UI.Docking.DockState.DockRightAutoHide, _
                Jallavik.Framework.UI.Docking.DockState.DockTopAutoHide
                Me.mnuAutoHide.Checked = True
            Case Jallavik.Framework.UI.Docking.DockState.DockBottom, _
                Jallavik.Framework.UI.Docking.DockState.DockLeft, _
                Jallavik.Framework.UI.Docking.DockState.DockRight, _
                Jallavik.Framework.UI.Docking.DockState.DockTop
                Me.mnuDockable.Checked = True
        End Select
    End Sub

    Private Sub tabFilter_SelectedTabChanged(ByVal sender As Object, ByVal e As Jallavik.Framework.UI.Tabs.SelectedTabChangedEventArgs) Handles tabFilter.SelectedTabChanged
        priApplicaFiltro()
    End Sub

    Private Sub grdTransfer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdTransfer.SelectedIndexChanged
        Dim oCurrent As DataRow = Nothing
        If Not Me.grdTransfer.SelectedObject Is Nothing Then
            If TypeOf Me.grdTransfer.SelectedObject Is DataRowView Then
                oCurrent = DirectCast(Me.grdTransfer.SelectedObject, DataRowView).Row
            ElseIf TypeOf Me.grdTransfer.SelectedObject Is DataRow Then
                oCurrent = Me.grdTransfer.SelectedObject
            End If
        End If
        ' Returns early when the selection has not changed, including when both are Nothing, so
        ' Selected is not reassigned and the buttons keep their current visibility.
        If oCurrent Is clFileSharingConnectionManager.Traffic.Selected Then
            Exit Sub
        End If
        clFileSharingConnectionManager.Traffic.Selected = oCurrent
        If oCurrent Is Nothing Then
            Me.buPlay.Visible = False
            Me.buPause.Visible = False
        Else
            ' Play shows only for a paused transfer and Pause only for one in progress; any other
            ' state hides both.
            Dim eState As Byte = oCurrent("State")
            Me.buPlay.Visible = eState = enStatoTrasferimento.InPausa
            Me.buPause.Visible = eState = enStatoTrasferimento.InCorso
        End If
    End Sub

    Private Sub buShutDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buShutDown.Click
        ' This button pauses every transfer through PauseAll rather than only the selected one.
        clFileSharingConnectionManager.Traffic.PauseAll()
    End Sub

    Private Sub buPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buPlay.Click
        clFileSharingConnectionManager.Traffic.Start()
    End Sub

    Private Sub buPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buPause.Click
        clFileSharingConnectionManager.Traffic.Pause()
    End Sub

    Private Sub buPlayAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buPlayAll.Click
        Dim oCurrent As DataRow
        Dim oSelected As DataRow = clFileSharingConnectionManager.Traffic.Selected
        Dim eState As Byte
        ' Loops over the table itself rather than the filtered grid view, so paused transfers
        ' hidden by the current tab are started as well.
        For Each oCurrent In Me.DataSource.Tables("Traffic").Rows
            eState = oCurrent("State")
            If eState = enStatoTrasferimento.InPausa Then
                ' Start works on Selected, so it is set before each call and given back to the
                ' grid's selection after the loop.
                clFileSharingConnectionManager.Traffic.Selected = oCurrent
                clFileSharingConnectionManager.Traffic.Start()
            End If
        Next
        ' Puts back the row that was selected before the loop, so the grid selection and
        ' Traffic.Selected agree again.
        clFileSharingConnectionManager.Traffic.Selected = oSelected
    End Sub

#End Region

End Class
