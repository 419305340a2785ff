' Stand-in for the framework's theme editor: picks a saved theme, changes its colours, tries them and saves them
' under a name in the theme manager's file.
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.UI.EasyRender

    ''' <summary>
    ''' Builds one colour button for each name in clThemeManager.NomiColori and keeps the picked
    ''' colours in mColori. Copies of that dictionary go to ThemeMan, either to try them (Applica)
    ''' or to save them under the combo box's text. Choosing a theme reloads mColori from LeggiTemi
    ''' before the buttons are repainted.
    ''' </summary>
    Public Class frmEasyRenderEditor
        Inherits Form

        Private ReadOnly comTema As New ComboBox With {.Dock = DockStyle.Top}
        Private ReadOnly tabColori As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2}
        Private ReadOnly mColori As New Dictionary(Of String, Color)
        Private ReadOnly mBottoni As New Dictionary(Of String, Button)

        Public Sub New()
            Me.Text = BaseApp.GetString("Editor dei temi")
            Me.Size = New Size(360, 330)
            Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
            For Each sNome As String In clThemeManager.NomiColori
                Dim s As String = sNome
                Dim bu As New Button With {.Width = 120, .FlatStyle = FlatStyle.Flat}
                AddHandler bu.Click, Sub() ScegliColore(s)
                tabColori.Controls.Add(New Label With {.Text = BaseApp.GetString(s), .AutoSize = True, .Anchor = AnchorStyles.Left})
                tabColori.Controls.Add(bu)
                mBottoni(s) = bu
            Next
            Dim pan As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim buSalva As New Button With {.Text = BaseApp.GetString("Salva"), .AutoSize = True}
            Dim buProva As New Button With {.Text = BaseApp.GetString("Applica"), .AutoSize = True}
            AddHandler buSalva.Click, AddressOf buSalva_Click
            AddHandler buProva.Click, Sub() BaseApp.Current.ThemeMan.ApplyColors(New Dictionary(Of String, Color)(mColori))
            pan.Controls.AddRange(New Control() {buSalva, buProva})
            Controls.AddRange(New Control() {tabColori, pan, comTema})
            comTema.Items.AddRange(BaseApp.Current.ThemeMan.GetThemeList().ToArray())
            AddHandler comTema.SelectedIndexChanged, AddressOf comTema_SelectedIndexChanged
            MostraColori()
        End Sub

        Private Sub comTema_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim colori As Dictionary(Of String, Color) = Nothing
            mColori.Clear()
            If BaseApp.Current.ThemeMan.LeggiTemi().TryGetValue(comTema.Text, colori) Then
                For Each kv In colori
                    mColori(kv.Key) = kv.Value
                Next
            End If
            MostraColori()
        End Sub

        Private Sub MostraColori()
            For Each kv In mBottoni
                kv.Value.BackColor = If(mColori.ContainsKey(kv.Key), mColori(kv.Key), SystemColors.Control)
                kv.Value.Text = If(mColori.ContainsKey(kv.Key), ColorTranslator.ToHtml(mColori(kv.Key)), "-")
            Next
        End Sub

        Private Sub ScegliColore(ByVal sNome As String)
            Using dlg As New ColorDialog With {.Color = mBottoni(sNome).BackColor}
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                mColori(sNome) = dlg.Color
            End Using
            MostraColori()
        End Sub

        ''' <summary>
        ''' Salva i colori sotto il nome scritto nella casella (un tema nuovo se il nome è nuovo).
        ''' </summary>
        Private Sub buSalva_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim sNome As String = comTema.Text.Trim()
            If sNome.Length = 0 OrElse sNome = "-" Then Return
            BaseApp.Current.ThemeMan.SaveTheme(sNome, New Dictionary(Of String, Color)(mColori))
            If Not comTema.Items.Contains(sNome) Then comTema.Items.Add(sNome)
        End Sub

    End Class

End Namespace
