' Stand-in for BrightIdeasSoftware.DataListView: an ObjectListView bound to a DataSource (a BindingSource,
' DataTable, DataView or DataSet with DataMember); its rows are the list's DataRowViews and follow its changes.
Imports System.ComponentModel

Namespace BrightIdeasSoftware

    Public Class DataListView
        Inherits ObjectListView

        Private mDataSource As Object
        Private mDataMember As String = String.Empty
        Private mCurrency As CurrencyManager

        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(ByVal value As Object)
                mDataSource = value
                Rebind()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return mDataMember
            End Get
            Set(ByVal value As String)
                mDataMember = If(value, String.Empty)
                Rebind()
            End Set
        End Property

        Private Sub Rebind()
            If mCurrency IsNot Nothing Then RemoveHandler mCurrency.ListChanged, AddressOf Lista_ListChanged
            mCurrency = Nothing
            If mDataSource IsNot Nothing AndAlso BindingContext IsNot Nothing Then
                Try
                    mCurrency = TryCast(BindingContext(mDataSource, mDataMember), CurrencyManager)
                Catch ex As ArgumentException
                    mCurrency = Nothing
                End Try
            End If
            If mCurrency IsNot Nothing Then AddHandler mCurrency.ListChanged, AddressOf Lista_ListChanged
            RebuildColumnsAndRows()
        End Sub

        ''' <summary>
        ''' Senza colonne definite, una colonna per ogni colonna della tabella.
        ''' </summary>
        Private Sub RebuildColumnsAndRows()
            If mCurrency Is Nothing Then
                BuildList(Nothing)
                Return
            End If
            If AllColumns.Count = 0 Then
                For Each pd As PropertyDescriptor In mCurrency.GetItemProperties()
                    AllColumns.Add(New OLVColumn With {.AspectName = pd.Name, .Text = pd.DisplayName, .Width = 100})
                Next
            End If
            BuildList(mCurrency.List)
        End Sub

        Private Sub Lista_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            ' A column added, changed or removed in the bound list is ignored in this stub, so the
            ' columns stay as first built, whereas the library's DataListView reinitialises its
            ' data source and regenerates its columns on these changes.
            If e.ListChangedType = ListChangedType.PropertyDescriptorAdded OrElse e.ListChangedType = ListChangedType.PropertyDescriptorDeleted _
               OrElse e.ListChangedType = ListChangedType.PropertyDescriptorChanged Then Return
            If e.ListChangedType = ListChangedType.ItemChanged AndAlso e.NewIndex >= 0 AndAlso e.NewIndex < Items.Count Then
                RefreshRow(e.NewIndex, mCurrency.List(e.NewIndex))
                Return
            End If
            Dim iSel As Integer = SelectedIndex
            RebuildColumnsAndRows()
            If iSel < Items.Count Then SelectedIndex = iSel
        End Sub

        Protected Overrides Sub OnBindingContextChanged(ByVal e As EventArgs)
            MyBase.OnBindingContextChanged(e)
            Rebind()
        End Sub

    End Class

End Namespace
