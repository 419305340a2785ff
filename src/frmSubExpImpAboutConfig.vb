Imports Jallavik.Framework.App
Imports Jallavik.Macchine.Core

Public Class frmSubExpImpAboutConfig
    Implements IAppWinStyle

    Private dicGlobalScope As Dictionary(Of String, String)
    Private dicUserScope As Dictionary(Of String, String)
    Private dicSelectedScope As Dictionary(Of String, String)  'sarà un riferimento a uno dei due
    Private boSetUnCheckAsStringEmpty As Boolean = False

    Public Property TitleWin As String
        Get
            Return labJunk.Text
        End Get
        Set(ByVal value As String)
            labJunk.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Created on first use, so the caller can fill it before showing the dialog.
    ''' </summary>
    Public ReadOnly Property GlobalScope As Dictionary(Of String, String)
        Get
            If dicGlobalScope Is Nothing Then
                dicGlobalScope = New Dictionary(Of String, String)(10)
            End If
            Return dicGlobalScope
        End Get
    End Property
    Public ReadOnly Property UserScope As Dictionary(Of String, String)
        Get
            If dicUserScope Is Nothing Then
                dicUserScope = New Dictionary(Of String, String)(10)
            End If
            Return dicUserScope
        End Get
    End Property
    Public ReadOnly Property SelectedScope As Dictionary(Of String, String)
        Get
            Return dicSelectedScope
        End Get
    End Property
    Public Property SetUnCheckAsStringEmpty As Boolean
        Get
            Return boSetUnCheckAsStringEmpty
        End Get
        Set(ByVal value As Boolean)
            boSetUnCheckAsStringEmpty = value
        End Set
    End Property

    Private Sub priRefreshList()
        'prepara le collection
        Dim scope As Dictionary(Of String, String)

        ' While Tag is "!", txtValue_TextChanged leaves the dictionaries alone. Tag must be reset
        ' afterwards, or later typing is no longer stored.
        txtValue.Tag = "!"  'per non far scattare l'evento textchanged
        txtValue.Text = String.Empty
        txtValue.Tag = String.Empty  'così l'evento txtValue_TextChanged riprende a funzionare
        txtValue.Enabled = False
        labValue.Text = BaseApp.GetString("Valore attuale") + ":"

        If opiGlobalScope.Checked Then
            scope = GlobalScope
        Else
            scope = UserScope
        End If

        lisConfig.Items.Clear()
        For Each key As String In scope.Keys
            ' Entries start ticked only in the global scope and only when SetUnCheckAsStringEmpty
            ' is set; in the user scope they always start unticked.
            lisConfig.Items.Add(key, SetUnCheckAsStringEmpty And opiGlobalScope.Checked)
        Next
    End Sub

    Private Sub lisConfig_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lisConfig.SelectedIndexChanged
        'se ho selezionato qualcosa nella lista devo apprestare il textbox ad accogliere
        'il valore ad esso corrispondente
        If lisConfig.SelectedItem IsNot Nothing AndAlso Not String.IsNullOrEmpty(lisConfig.SelectedItem) Then
            txtValue.Tag = "!"  'per non far scattare l'evento textchanged
            If opiGlobalScope.Checked Then
                ' The key always exists here, because the list was filled from this same scope's
                ' keys.
                txtValue.Text = GlobalScope.Item(lisConfig.SelectedItem.ToString)
            Else
                txtValue.Text = UserScope.Item(lisConfig.SelectedItem.ToString)
            End If
            txtValue.Tag = String.Empty  'così l'evento txtValue_TextChanged riprende a funzionare
            txtValue.Enabled = True
            labValue.Text = BaseApp.GetStringFormat("Valore attuale di {0}", lisConfig.SelectedItem.ToString) + ":"
        Else
            txtValue.Tag = "!"  'per non far scattare l'evento textchanged
            txtValue.Text = String.Empty
            txtValue.Tag = String.Empty  'così l'evento txtValue_TextChanged riprende a funzionare
            labValue.Text = BaseApp.GetStringFormat("Valore attuale") + ":"
            txtValue.Enabled = False
        End If
    End Sub

    'se aggiorno il textbox devo refreshare la collection corrispondente
    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        If txtValue.Tag <> "!" Then  'è un flag per evitare le modifiche nella collection quando aggiorno io il textbox
            If lisConfig.SelectedItem IsNot Nothing Then
                If opiGlobalScope.Checked Then
                    ' Edits go straight into the scope dictionary as the user types, so they
                    ' remain there even if the dialog is then cancelled.
                    GlobalScope.Item(lisConfig.SelectedItem.ToString) = txtValue.Text
                Else
                    UserScope.Item(lisConfig.SelectedItem.ToString) = txtValue.Text
                End If
            End If
        End If
    End Sub

    Private Sub frmSubExpImpAboutConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        priRefreshList()
    End Sub

    Private Sub opi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opiGlobalScope.CheckedChanged, opiUserScope.CheckedChanged
        ' Switching scope raises this once for each radio button, and every refresh resets all
        ' ticks and the value box.
        priRefreshList()
    End Sub

    Private Sub buOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buOk.Click
        'la collezione risultante sarà il dic selezionato
        Dim scope As Dictionary(Of String, String)
        If opiGlobalScope.Checked Then
            scope = GlobalScope
        Else
            scope = UserScope
        End If
        'leggo i check settati
        For i As Integer = 0 To lisConfig.Items.Count - 1
            Dim key As String = lisConfig.Items.Item(i).ToString
            If Not lisConfig.GetItemChecked(i) Then
                If SetUnCheckAsStringEmpty Then
                    scope.Item(key) = String.Empty
                Else
                    scope.Remove(key)
                End If
            End If
        Next

        ' This is the same dictionary as GlobalScope or UserScope, not a copy, so the caller sees
        ' the removals and blanked values there too. It stays Nothing until OK is clicked.
        dicSelectedScope = scope
    End Sub

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        BaseApp.Current.ApplyStyle(Me)

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        'inizializzo il flag per evitare le modifiche nella collection quando aggiorno io il textbox
        txtValue.Tag = String.Empty
    End Sub

    Public ReadOnly Property TitleControls As Control() Implements IAppWinStyle.TitleControls
        Get
            Dim ctrls(0) As Control
            ctrls(0) = panTitolo
            Return ctrls
        End Get
    End Property
End Class
