' Stand-in for the framework's ucGrid: a DataGridView bound through its own BindingSource (DataSource, DataMember,
' Filter), with optional leading check, icon and radio columns; the radio row gives MyValue, the value of its
' PrimaryKeyName column.
Namespace Jallavik.Framework.UI.Grid

    ''' <summary>
    ''' Uses its own BindingSource as the base DataSource, so the shadowed DataSource, DataMember
    ''' and Filter all act on that source, and setting DataSource clears DataMember first. Three
    ''' hidden 24-pixel columns lead the grid. Clicking a radio cell, or setting RadioCheckedRow,
    ''' checks that row and unchecks the rest. MyValue reads or selects rows by the PrimaryKeyName
    ''' cell and falls back to the current row when no radio row is checked.
    ''' </summary>
    Public Class ucGrid
        Inherits DataGridView

        Private ReadOnly mBinding As New BindingSource
        Private ReadOnly colCheck As New DataGridViewCheckBoxColumn With {.Name = "colCheck", .HeaderText = String.Empty, .Width = 24, .Visible = False}
        Private ReadOnly colIcon As New DataGridViewImageColumn With {.Name = "colIcon", .HeaderText = String.Empty, .Width = 24, .Visible = False, .ReadOnly = True}
        Private ReadOnly colRadio As New DataGridViewCheckBoxColumn With {.Name = "colRadio", .HeaderText = String.Empty, .Width = 24, .Visible = False}
        Private mRadioCheckedRow As Integer = -1

        Public Property PrimaryKeyName As String = "GUID"

        Public Sub New()
            Columns.AddRange(New DataGridViewColumn() {colRadio, colCheck, colIcon})
            AllowUserToAddRows = False
            MyBase.DataSource = mBinding
        End Sub

        Public Shadows Property DataSource As Object
            Get
                Return mBinding.DataSource
            End Get
            Set(ByVal value As Object)
                mBinding.DataMember = String.Empty
                mBinding.DataSource = value
            End Set
        End Property

        Public Shadows Property DataMember As String
            Get
                Return mBinding.DataMember
            End Get
            Set(ByVal value As String)
                mBinding.DataMember = value
            End Set
        End Property

        Public Property Filter As String
            Get
                Return mBinding.Filter
            End Get
            Set(ByVal value As String)
                mBinding.Filter = value
            End Set
        End Property

        Public Property ColumnCheckVisible As Boolean
            Get
                Return colCheck.Visible
            End Get
            Set(ByVal value As Boolean)
                colCheck.Visible = value
            End Set
        End Property

        Public Property ColumnIconVisible As Boolean
            Get
                Return colIcon.Visible
            End Get
            Set(ByVal value As Boolean)
                colIcon.Visible = value
            End Set
        End Property

        Public Property ColumnRadioVisible As Boolean
            Get
                Return colRadio.Visible
            End Get
            Set(ByVal value As Boolean)
                colRadio.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' La riga scelta con la colonna radio, -1 se nessuna.
        ''' </summary>
        Public Property RadioCheckedRow As Integer
            Get
                Return mRadioCheckedRow
            End Get
            Set(ByVal value As Integer)
                mRadioCheckedRow = If(value < RowCount, value, -1)
                For Each r As DataGridViewRow In Rows
                    r.Cells(colRadio.Index).Value = (r.Index = mRadioCheckedRow)
                Next
            End Set
        End Property

        ''' <summary>
        ''' La chiave della riga scelta (radio, altrimenti quella corrente); impostarla sceglie la riga con quella chiave.
        ''' </summary>
        Public Property MyValue As Object
            Get
                Dim iRiga As Integer = If(mRadioCheckedRow >= 0, mRadioCheckedRow, If(CurrentRow Is Nothing, -1, CurrentRow.Index))
                If iRiga < 0 OrElse Not Columns.Contains(PrimaryKeyName) Then Return Nothing
                Return Rows(iRiga).Cells(PrimaryKeyName).Value
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse Not Columns.Contains(PrimaryKeyName) Then
                    RadioCheckedRow = -1
                    Return
                End If
                For Each r As DataGridViewRow In Rows
                    If value.Equals(r.Cells(PrimaryKeyName).Value) Then RadioCheckedRow = r.Index
                Next
            End Set
        End Property

        Protected Overrides Sub OnCellContentClick(ByVal e As DataGridViewCellEventArgs)
            If e.ColumnIndex = colRadio.Index AndAlso e.RowIndex >= 0 Then RadioCheckedRow = e.RowIndex
            MyBase.OnCellContentClick(e)
        End Sub

    End Class

End Namespace
