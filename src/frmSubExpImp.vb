' A dialog for choosing which sub-tables to import or export, where each checkbox's Tag holds a
' table name. The form and its caller share one list of names through SubTabelle. On load, the
' checkboxes in two frames are ticked to match that list. Later clicks on the handled checkboxes
' add or remove their Tag in the same list.
Imports Jallavik.Macchine.Core
Imports Jallavik.Macchine.Datasets
Imports Jallavik.Macchine.Reports
Imports Jallavik.Framework

Public Class frmSubExpImp : Implements App.IAppWinStyle

    ''' <summary>
    ''' The caller can hand its own list in through SubTabelle, so click changes show up in the
    ''' caller's list.
    ''' </summary>
    Private lisSubTabelle As New List(Of String)

    ' Titolo della form
    Public Property TitleWin As String
        Get
            Return labJunk.Text
        End Get
        Set(ByVal value As String)
            labJunk.Text = value
        End Set
    End Property

    ' Collezione (di stringhe) delle tabelle da importare / esportare
    Public Property SubTabelle As List(Of String)
        Get
            Return lisSubTabelle
        End Get
        Set(ByVal value As List(Of String))
            lisSubTabelle = value
        End Set
    End Property

    ' All'entrata nella form, eseguo la sincronizzazione dei checkbox
    ' in base al contenuto della collezione delle tabelle
    Private Sub frmSubExpImp_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' While the Tag is "!", cheSub_CheckedChanged ignores the Checked changes made by this
        ' sync.
        Me.Tag = "!"

        Dim chek As CheckBox

        For Each co As Control In fraSubAS.Controls
            If TypeOf (co) Is CheckBox Then
                chek = co
                ' A box is ticked only if its Tag is in the list, so with {"Cartelli"} only the
                ' box tagged "Cartelli" stays checked.
                chek.Checked = lisSubTabelle.Contains(chek.Tag)
            End If
        Next

        For Each co As Control In fraSubBLOB.Controls
            If TypeOf (co) Is CheckBox Then
                chek = co
                chek.Checked = lisSubTabelle.Contains(chek.Tag)
            End If
        Next

        ' Clearing the flag lets user clicks update the list again.
        Me.Tag = String.Empty
    End Sub


    ' Al click sui vari CheckBox
    Private Sub cheSub_CheckedChanged(sender As Object, e As EventArgs) _
                                                Handles CheckBox1.CheckedChanged, cheSubCartelli.CheckedChanged, cheSubPericoli.CheckedChanged, cheSubAzienda.CheckedChanged, cheSubFT.CheckedChanged

        ' Aggiorno l'elenco delle tabelle da "sistemare"
        Dim chek As CheckBox

        If Not Me.Tag = "!" Then
            If TypeOf (sender) Is CheckBox Then
                chek = sender
                If chek.Checked Then
                    ' The Contains check stops a table name from being added twice.
                    If Not lisSubTabelle.Contains(chek.Tag) Then lisSubTabelle.Add(chek.Tag)
                Else
                    If lisSubTabelle.Contains(chek.Tag) Then lisSubTabelle.Remove(chek.Tag)
                End If
            End If
        End If
    End Sub


    Public Sub New()

        InitializeComponent()
        ' The style is applied after InitializeComponent, once the controls exist.
        App.BaseApp.Current.ApplyStyle(Me)

    End Sub

    Public ReadOnly Property TitleControls As Control() Implements App.IAppWinStyle.TitleControls
        Get
            Return New Control() {panTitolo}
        End Get
    End Property
End Class
