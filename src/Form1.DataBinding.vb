' Drives data loading, error reporting and grid binding from the buttons on Form1. A single
' DataObjectFactory, built from "cemfu" and the application's startup folder, creates the data
' objects that fill dsCemFU, write it back, or run a duplicate count on the Statistiche table.
' Errors are handled in three ways: caught and shown in a message box, passed to the application's
' event manager, or left to escape the handler. Button10 binds grdProgettoPadre's selection to the
' GUIDP_Progetto field of the row in BindingSource3, converting between positions in
' BindingSource2 and GUIDs. grdMacchine's selection decides which Macchina row BindingSource3
' holds, so that binding follows the selected machine.
Imports Jallavik.Macchine.Core.App.clClass.clExtension
Imports System.IO
Imports Jallavik.Framework.UI.clGridTooltip
Imports Jallavik.Macchine.Icons

Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports Aga.Controls.Tree
Imports Jallavik.Framework.App.clEvent
Imports Jallavik.Framework.App
Imports Jallavik.Macchine.Core
Imports BrightIdeasSoftware

<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
<ComVisible(True)> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets any method with a Handles clause for one of these controls attach
    ''' automatically whenever the field is assigned.
    ''' </summary>
    Friend WithEvents bar11 As System.Windows.Forms.ToolStrip
    Friend WithEvents comSelPro As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents buINIT As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents tvTest As Aga.Controls.Tree.TreeViewAdv
    Friend WithEvents colStateIco As Jallavik.Macchine.Core.UI.Tree.NodeStateIconAdv
    Friend WithEvents colText As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents colExp As Aga.Controls.Tree.NodeControls.ExpandingIcon
    Friend WithEvents colMoreData As Aga.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents colFirst As Aga.Controls.Tree.TreeColumn
    Friend WithEvents colSecond As Aga.Controls.Tree.TreeColumn
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents txtJSONText As System.Windows.Forms.TextBox
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents buShowTooltip As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ApplicabileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NonApplicabileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NonEsaminatoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TabPage13 As System.Windows.Forms.TabPage
    Friend WithEvents lisIcone As System.Windows.Forms.ListView
    Friend WithEvents barIcone As System.Windows.Forms.ToolStrip
    Friend WithEvents buIconeGenera As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton5 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButton2 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripDropDownButton6 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripTextBox2 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents X16ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents X24ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents X32ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents X48ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents diaSave As System.Windows.Forms.SaveFileDialog

    ''' <summary>
    ''' Field initializers such as the factory run before this body, so every shared object exists
    ''' before InitializeComponent builds the controls and before any handler can fire.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region " [New] Icon "
    
    Private cIco As clIconManager = New clIconManager


#End Region

#Region " Gestione errore asincrono "

    ''' <summary>
    ''' The delegate is bound once, when the form is built, and always points at this instance's
    ''' EventDisplayAsyncronous.
    ''' </summary>
    Private deleError As deleEventDisplayAsyncronous = AddressOf Me.EventDisplayAsyncronous


#End Region


    Dim dati As New List(Of clForm1Prova)
    ''' <summary>
    ''' In VB, assigning Nothing to a DateTime stores its default value, DateTime.MinValue, not a
    ''' null.
    ''' </summary>
    Dim dtTest As DateTime = Nothing
    ''' <summary>
    ''' Every button creates its data objects through this one factory, so they all share the same
    ''' "cemfu" configuration and the same base folder.
    ''' </summary>
    Dim factory As DataObjects.Library.DataObjectFactory = New DataObjects.Library.DataObjectFactory("cemfu", System.Windows.Forms.Application.StartupPath)
    Dim sLaunchFile As String = String.Empty

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try
            ' A new data object is created on each click, and any failure from creation or the
            ' fill ends in the message box below.
            Dim oProgetto As DataObjects.Library.IDataObject(Of DataSet) = factory.Create("Progetto")

            ' The command names the stored operation and the three tables it loads into dsCemFU,
            ' so any control bound to those tables shows the new rows.
            Dim com = New DataObjects.Library.DataObjectCommand("GetProgetti", Nothing, "Progetto", "Macchina", "Statistiche")
            oProgetto.Fill(dsCemFU, com)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click


        Try
            Dim oProgetto As DataObjects.Library.IDataObject(Of DataSet) = factory.Create("Progetto")

            ' This uses the same three table names as Button1's fill, so it writes back the tables
            ' that Button1 loads.
            Dim com = New DataObjects.Library.DataObjectCommand("UpdateProgetti", Nothing, "Progetto", "Macchina", "Statistiche")
            oProgetto.Update(dsCemFU, com)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Try


            Dim oStat As DataObjects.Library.IDataObject(Of Jallavik.Macchine.Datasets.cemfuDataSet) = factory.Create("Statistiche")
            
            ' One command object serves both runs, and KeyValue and ReturnValue are read from it
            ' after each Fill.
            Dim com = New DataObjects.Library.DataObjectCommand("CountDuplicates", Nothing, "Statistiche")
            oStat.Fill(dsCemFU, com)
            MsgBox(com.KeyValue.ToString() & " " & com.ReturnValue.ToString())
            ' The second run repeats the count with KeyValue set to a fixed GUID instead of the
            ' value the first run used.
            com.KeyValue = New System.Guid("50d4e23e-3b79-4c56-96ec-33473fef996b")
            oStat.Fill(dsCemFU, com)
            MsgBox(com.KeyValue.ToString() & " " & com.ReturnValue.ToString())


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' These captions are set at run time and replace whatever text the designer gave the two
    ''' buttons.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        Button8.Text = "Prova pro"
        Button11.Text = "NAMEDPIPE"

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try



            Dim strMessage As String = ""
            strMessage = "Mancano 10 secondi alla fusione del nocciolo." & vbCrLf & _
                         "Si consiglia di evacuare la zona nel più breve tempo possibile." & vbCrLf & vbCrLf & _
                         "Per maggiori informazioni, contattare Jallavik s.r.l."
            ' The exception is thrown only to reach the Catch, where Generate records it in the
            ' event manager and Display then shows it.
            Throw New Exception(strMessage)

        Catch ex As Exception

            BaseApp.Current.EventMan.Generate(ex)
            BaseApp.Current.EventMan.Display()

        End Try
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim strMessage As String = ""
        strMessage = "Mancano 10 secondi alla fusione del nocciolo." & vbCrLf & _
                     "Si consiglia di evacuare la zona nel più breve tempo possibile." & vbCrLf & vbCrLf & _
                     "Per maggiori informazioni, contattare Jallavik s.r.l."
        ' With no Try block, the exception leaves the click handler and is left to whatever
        ' unhandled-exception handling the application has.
        Throw New Exception(strMessage)

    End Sub

    Private WithEvents RtfDataGridView1 As Framework.UI.RTF.rtfDataGridView

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Each click builds a new grid and adds it to TabPage5, so repeated clicks stack several
        ' grids on the page while the field refers only to the newest.
        RtfDataGridView1 = New Framework.UI.RTF.rtfDataGridView
        RtfDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        RtfDataGridView1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        RtfDataGridView1.Location = New System.Drawing.Point(3, 3)
        RtfDataGridView1.Name = "RtfDataGridView1"
        RtfDataGridView1.Size = New System.Drawing.Size(619, 464)
        RtfDataGridView1.TabIndex = 0
        TabPage5.Controls.Add(RtfDataGridView1)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

      
    End Sub

    Private Sub DataGridView4_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView4.CellContentClick

        ' A click on a column header reports row -1, which has no cells to read.
        If e.RowIndex < 0 Then Exit Sub

        Select Case e.ColumnIndex
            Case 0
                ' A DBNull cell passes this check and produces a message box with empty text.
                If Not DataGridView4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then

                    MsgBox(DataGridView4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString())

                End If

            Case 1

                ' Column 0 holds the image: the check box that column 1 opens or closes to editing
                ' is the one in column 2.
                Dim p As DataGridViewCheckBoxCell = DataGridView4.Rows(e.RowIndex).Cells(2)
                If Not DataGridView4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then

                    ' The value in column 1 is converted to Boolean and decides whether the check
                    ' box in column 2 can be edited. A value that cannot be converted throws.
                    p.ReadOnly = DataGridView4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value


                End If


        End Select


    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        ' The shared ShowDataSet method on BaseApp decides what is shown; nothing is passed in
        ' from this form.
        BaseApp.ShowDataSet()

    End Sub

    Private bnd1, bnd2 As Binding

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        Dim t1 As New delTEST1(AddressOf Me.TEST1)
        Dim t2 As New delTEST2(AddressOf Me.TEST2)
        Dim ol As New TypedObjectListView(Of DataRowView)(grdProgettoPadre)

        Dim pr As RenderDelegate = AddressOf Me.priTestDraw

        bnd1 = New Binding("Text", Me.BindingSource3, "CI", False, DataSourceUpdateMode.Never)

        ' Because of OnPropertyChanged, every change to SelectedIndex is parsed and written
        ' straight back to GUIDP_Progetto, not only when the grid loses focus.
        bnd2 = New Binding("SelectedIndex", Me.BindingSource3, "GUIDP_Progetto", True, DataSourceUpdateMode.OnPropertyChanged)
        ' Mono's constructor drops formattingEnabled: without it a failed write (the DBNull of no selection, seen
        ' on the way to another row) is thrown instead of reported to BindingComplete.
        bnd2.FormattingEnabled = True

        ' The handlers are attached before the binding is added, because adding it pushes the
        ' current field value into the grid at once through Format.
        AddHandler bnd2.BindingComplete, AddressOf proBindingCompleteCTRL
        AddHandler bnd2.Format, AddressOf proFormatCTRL
        AddHandler bnd2.Parse, AddressOf proParseCTRL

        Me.grdProgettoPadre.DataBindings.Add(bnd2)
        ' ObjectListView uses a custom cell renderer only when OwnerDraw is on, so this line must
        ' stay for column 0's radio-button look.
        grdProgettoPadre.OwnerDraw = True
        grdProgettoPadre.AllColumns(0).Renderer = New RadioButtonCellRenderer

    End Sub

    ''' <summary>
    ''' When a transfer fails in either direction, the selection is cleared to -1, so the grid never
    ''' shows a row that the bound field does not hold.
    ''' </summary>
    Protected Overridable Sub proBindingCompleteCTRL(ByVal sender As Object, ByVal e As BindingCompleteEventArgs)

        If e.BindingCompleteState = BindingCompleteState.Exception Then
            Me.grdProgettoPadre.SelectedIndex = -1
        End If

    End Sub

    ''' <summary>
    ''' Converts a GUID to its position in BindingSource2. For example, a GUID held by the third row
    ''' there gives SelectedIndex 2, and Find gives -1 when no row matches. A value of Nothing also
    ''' becomes -1, which means no selection.
    ''' </summary>
    Protected Overridable Sub proFormatCTRL(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If (Not e.Value Is Nothing) Then
            e.Value = Me.BindingSource2.Find("GUID", e.Value)
        Else
            e.Value = -1
        End If
    End Sub

    ''' <summary>
    ''' Does the reverse of proFormatCTRL. Index 2 reads the GUID column of BindingSource2's third
    ''' row and stores it in GUIDP_Progetto, and -1 stores DBNull. A value that is not an Integer is
    ''' passed through unchanged. BindingSource2 must list rows in the same order as the grid, or
    ''' the wrong GUID is written.
    ''' </summary>
    Protected Overridable Sub proParseCTRL(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If TypeOf e.Value Is Integer Then
            Dim iIndex As Integer = CType(e.Value, Integer)
            If iIndex >= 0 Then
                Dim drv As DataRowView = CType(Me.BindingSource2.Item(iIndex), DataRowView)
                e.Value = DirectCast(drv.Item("GUID"), System.Guid)
            Else
                e.Value = DBNull.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' These delegate signatures match TEST1 and TEST2, which read and write the GUID column of a
    ''' DataRowView.
    ''' </summary>
    Delegate Function delTEST1(ByVal x As DataRowView) As Guid
    Delegate Sub delTEST2(ByVal x As DataRowView, ByVal newGuid As Object)
    Public Function TEST1(ByVal x As DataRowView) As Guid

        Return CType(x.Item("GUID"), Guid)

    End Function
    Public Sub TEST2(ByVal x As DataRowView, ByVal newGuid As Object)
        ' CType throws when newGuid is neither a Guid nor convertible to one, and in that case the
        ' row is left unchanged.
        x.Item("GUID") = CType(newGuid, Guid)
    End Sub

    Dim row As Macchine.Datasets.cemfuDataSet.MacchinaRow
    ''' <summary>
    ''' Retargeting BindingSource3 to the selected Macchina row moves every binding on it, including
    ''' bnd2 once Button10 has run, to that machine.
    ''' </summary>
    Private Sub grdMacchine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdMacchine.SelectedIndexChanged

        If grdMacchine.SelectedIndex >= 0 Then

            ' The grid's index is used directly as a position in the Macchina table, so the grid
            ' must list rows in table order. A negative index, meaning no selection, keeps the
            ' previous row bound.
            row = dsCemFU.Macchina.Item(grdMacchine.SelectedIndex)
            Me.BindingSource3.DataSource = row

        End If

    End Sub

End Class
