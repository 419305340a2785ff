' Stand-in for the framework's ucDataListView: the program's grid, a DataListView bound through its own
' BindingSource, its columns read from a saved layout (Resources\Layouts\<name>.xml), with optional check,
' radio and icon columns.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports BrightIdeasSoftware
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Icons

Namespace Jallavik.Framework.UI

    Public Class DataListViewCheckStateEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Lo stato che la riga sta per prendere; il gestore lo può cambiare.
        ''' </summary>
        Public Property CheckValue As CheckState
        Public Property RowObject As Object
    End Class

    Public Class ucDataListView
        Inherits DataListView

        Private ReadOnly mBinding As New BindingSource
        Private mLayout As String

        ''' <summary>
        ''' Alzato prima che una riga cambi spunta.
        ''' </summary>
        Public Event CheckStatePutting(ByVal sender As Object, ByVal e As DataListViewCheckStateEventArgs)

        Public Property AllowWordWrap As Boolean
        Public Property ColumnIconVisible As Boolean
        Public Property ColumnRadioVisible As Boolean
        Public Property Overlay As Object
        Public Property TableLayout As Object
        Public Property PrimaryKeyName As String = "GUID"

        Public ReadOnly Property BindingSourceInstance As BindingSource
            Get
                Return mBinding
            End Get
        End Property

        Public Property BindingSourceDataSource As Object
            Get
                Return mBinding.DataSource
            End Get
            Set(ByVal value As Object)
                mBinding.DataSource = value
            End Set
        End Property

        Public Property BindingSourceDataMember As String
            Get
                Return mBinding.DataMember
            End Get
            Set(ByVal value As String)
                mBinding.DataMember = value
            End Set
        End Property

        Public Property BindingSourceFilter As String
            Get
                Return mBinding.Filter
            End Get
            Set(ByVal value As String)
                mBinding.Filter = value
            End Set
        End Property

        ''' <summary>
        ''' La colonna di spunta: una casella per riga.
        ''' </summary>
        Public Property ColumnCheckVisible As Boolean
            Get
                Return CheckBoxes
            End Get
            Set(ByVal value As Boolean)
                CheckBoxes = value
            End Set
        End Property

        ''' <summary>
        ''' La chiave (colonna PrimaryKeyName) della riga selezionata, Guid.Empty se nessuna.
        ''' </summary>
        Public ReadOnly Property SelectedGUID As Guid
            Get
                Dim drv As DataRowView = TryCast(SelectedObject, DataRowView)
                If drv Is Nothing OrElse IsDBNull(drv(PrimaryKeyName)) Then Return Guid.Empty
                Return CType(drv(PrimaryKeyName), Guid)
            End Get
        End Property

        ''' <summary>
        ''' Legge le colonne del layout sName; False se il layout non c'è (la griglia allora non va legata).
        ''' Un layout già caricato si rilegge solo con boRicarica.
        ''' </summary>
        Public Function LoadLayout(ByVal sName As String, Optional ByVal boRicarica As Boolean = False) As Boolean
            Dim sFile As String = Path.Combine(Application.StartupPath, "Resources", "Layouts", sName & ".xml")
            If Not File.Exists(sFile) Then Return False
            If sName = mLayout AndAlso Not boRicarica Then Return True
            Dim xDoc As New XmlDocument
            xDoc.Load(sFile)
            AllColumns.Clear()
            If ColumnRadioVisible Then AllColumns.Add(New OLVColumn With {.Text = String.Empty, .Width = 40, .Renderer = New RadioRenderer})
            For Each xCol As XmlElement In xDoc.DocumentElement.SelectNodes("Colonna")
                AllColumns.Add(New OLVColumn With {.AspectName = xCol.GetAttribute("Nome"), .Text = BaseApp.GetString(xCol.GetAttribute("Titolo")), _
                                                   .Width = Integer.Parse(xCol.GetAttribute("Larghezza"))})
            Next
            mLayout = sName
            Return True
        End Function

        ''' <summary>
        ''' Lega la griglia alla tabella sTable di ds (Nothing la svuota).
        ''' </summary>
        Public Sub SetDataSource(ByVal ds As DataSet, ByVal sTable As String)
            Me.DataSource = Nothing
            mBinding.DataMember = String.Empty
            mBinding.DataSource = ds
            If ds Is Nothing Then Return
            mBinding.DataMember = sTable
            Me.DataSource = mBinding
        End Sub

        Public Sub CheckedAll()
            For Each lvi As ListViewItem In Items
                lvi.Checked = True
            Next
        End Sub

        Public Sub ClearChecked()
            For Each lvi As ListViewItem In Items
                lvi.Checked = False
            Next
        End Sub

        Protected Overrides Sub OnItemCheck(ByVal e As ItemCheckEventArgs)
            If Not Building Then
                Dim eArgs As New DataListViewCheckStateEventArgs With {.CheckValue = e.NewValue, .RowObject = Items(e.Index).Tag}
                RaiseEvent CheckStatePutting(Me, eArgs)
                e.NewValue = eArgs.CheckValue
            End If
            MyBase.OnItemCheck(e)
        End Sub

        ''' <summary>
        ''' Con ColumnIconVisible, l'icona della riga dalla libreria delle icone.
        ''' </summary>
        Protected Overrides Function GetImageIndex(ByVal o As Object) As Integer
            Dim drv As DataRowView = TryCast(o, DataRowView)
            If Not ColumnIconVisible OrElse drv Is Nothing OrElse absIconManager.Current Is Nothing Then Return -1
            Return absIconManager.Current.GetIconIndexFromLibraryForRow(drv.Row)
        End Function

        ''' <summary>
        ''' La colonna radio: acceso sulla riga selezionata, con l'icona della riga accanto.
        ''' </summary>
        Private Class RadioRenderer
            Inherits BaseRenderer

            Public Overrides Sub Render(ByVal g As Graphics, ByVal r As Rectangle)
                DrawBackground(g, r)
                RadioButtonRenderer.DrawRadioButton(g, New Point(r.X + 2, r.Y + (r.Height - 13) \ 2), _
                    If(IsItemSelected, VisualStyles.RadioButtonState.CheckedNormal, VisualStyles.RadioButtonState.UncheckedNormal))
                If ListItem.ImageIndex >= 0 AndAlso ListView.SmallImageList IsNot Nothing AndAlso ListItem.ImageIndex < ListView.SmallImageList.Images.Count Then
                    g.DrawImage(ListView.SmallImageList.Images(ListItem.ImageIndex), r.X + 18, r.Y + (r.Height - 16) \ 2, 16, 16)
                End If
            End Sub
        End Class

    End Class

End Namespace
