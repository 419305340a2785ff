' Declares the controls and data components of a Windows Forms window as Friend WithEvents fields,
' so code in the same assembly can reach them and handlers declared with Handles can bind to their
' events. The fields hold a typed dataset, several BindingSource objects, standard DataGridView
' grids, buttons, tab pages and a split container, plus two BrightIdeasSoftware DataListView grids
' and two grid controls from Jallavik.Framework.UI. Each field is Nothing until an instance is
' assigned, and Handles bindings attach only at assignment, so the controls must be created and
' assigned before their events can reach any handler.
Imports Jallavik.Framework
Imports Jallavik.DataObjects.Library
Imports Jallavik.Framework.UI
Imports Jallavik.Macchine.Datasets
Imports Jallavik.Macchine.Core
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigning another instance to a WithEvents field detaches Handles-bound handlers from the
    ''' old object and attaches them to the new one, so replacing this dataset also moves its event
    ''' wiring.
    ''' </summary>
    Friend WithEvents dsCemFU As Jallavik.Macchine.Datasets.cemfuDataSet
    Friend WithEvents bsProgetti As System.Windows.Forms.BindingSource
    Friend WithEvents bsMacchine As BindingSource
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents bsStatistiche As System.Windows.Forms.BindingSource
    ''' <summary>
    ''' The strip only appears when assigned to a control's ContextMenuStrip property, and the item
    ''' below shows only once it is added to the strip's Items collection.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ProvaToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Controls on unselected tab pages stay in the form's control tree and keep their data
    ''' bindings while hidden.
    ''' </summary>
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents GUIDDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DtCreazioneDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents DtModificaDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ContatoreModificheDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ContatoreImportazioniDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ContatoreEsportazioniDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents UtenteCreazioneCIDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents UtenteModificaCIDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents GUIDDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents GUIDPAziendaDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents CIDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents StatoDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents DSDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents DtInizioDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents DtFineDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents DtScadenzaDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Checkbox edits stay pending until the cell loses focus or CommitEdit is called, so a bound
    ''' field does not change on the click itself.
    ''' </summary>
    Friend WithEvents FlLineaDataGridViewCheckBoxColumn As DataGridViewCheckBoxColumn
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents pan As TableLayoutPanel
    Friend WithEvents DataGridView3 As DataGridView
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents Button4 As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents DataGridView4 As DataGridView
    Friend WithEvents Column2 As DataGridViewCheckBoxColumn
    Friend WithEvents Column3 As DataGridViewCheckBoxColumn
    ''' <summary>
    ''' A null cell value in an image column shows a placeholder image unless
    ''' DefaultCellStyle.NullValue is set.
    ''' </summary>
    Friend WithEvents Column4 As DataGridViewImageColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Button8 As Button
    Friend WithEvents UcGrid1 As Jallavik.Framework.UI.Grid.ucGrid
    Friend WithEvents Button9 As Button
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewImageColumn
    ''' <summary>
    ''' A combo box cell whose value is not among the column's items raises the grid's DataError
    ''' event when the cell is formatted.
    ''' </summary>
    Friend WithEvents Column6 As DataGridViewComboBoxColumn
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents TabPage7 As TabPage
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TextBox1 As TextBox
    ''' <summary>
    ''' A DataListView builds its rows from a data source such as a DataTable, DataView or
    ''' BindingSource assigned to its DataSource property, making one row per record.
    ''' </summary>
    Friend WithEvents grdMacchine As BrightIdeasSoftware.DataListView
    Friend WithEvents grdProgettoPadre As BrightIdeasSoftware.DataListView
    Friend WithEvents BindingSource1 As BindingSource
    Friend WithEvents BindingSource2 As BindingSource
    Friend WithEvents Button10 As Button
    Friend WithEvents BindingSource3 As BindingSource
    Friend WithEvents Button11 As Button
    Friend WithEvents TabPage8 As TabPage
    Friend WithEvents Button12 As Button
    Friend WithEvents grdCheck As Jallavik.Framework.UI.ucDataListView
    Friend WithEvents DataGridViewCheckBoxColumn1 As DataGridViewCheckBoxColumn
End Class
