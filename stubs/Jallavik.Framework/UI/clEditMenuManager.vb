' Stand-in for the framework's edit-menu manager: the Edit menu items and tool bar buttons whose Tag is a command
' number (0 Undo, 1 Redo, 3 Cut, 4 Copy, 5 Paste, 7 Delete, 8 Select all, 10 Properties) act on the focused
' control and are enabled by what it can do.
Namespace Jallavik.Framework.UI

    Public Class clEditMenuManager
        Implements IDisposable

        Private Enum enComando
            Annulla = 0
            Ripeti = 1
            Taglia = 3
            Copia = 4
            Incolla = 5
            Elimina = 7
            SelezionaTutto = 8
            Proprieta = 10
        End Enum

        Private ReadOnly mVoci As New List(Of ToolStripItem)
        Private ReadOnly mMenu As New List(Of ToolStripMenuItem)
        Private mBarra As ToolStrip
        Private mUltimo As Control

        Public Sub New()
            AddHandler Application.Idle, AddressOf Aggiorna
        End Sub

        ''' <summary>
        ''' Collega le voci del menu (e del suo sottomenu) che hanno un comando nel Tag.
        ''' </summary>
        Public Sub ConnectMenus(ByVal mnu As ToolStripMenuItem)
            mMenu.Add(mnu)
            mBarra = If(mBarra, mnu.Owner)
            AddHandler mnu.DropDownOpening, AddressOf Aggiorna
            For Each tsi As ToolStripItem In mnu.DropDownItems
                Collega(tsi)
            Next
        End Sub

        Public Sub ConnectButtons(ByVal bar As ToolStrip)
            mBarra = If(mBarra, bar)
            For Each tsi As ToolStripItem In bar.Items
                Collega(tsi)
            Next
        End Sub

        Private Sub Collega(ByVal tsi As ToolStripItem)
            Dim iCmd As Integer
            If tsi.Tag Is Nothing OrElse Not Integer.TryParse(tsi.Tag.ToString(), iCmd) Then Return
            mVoci.Add(tsi)
            AddHandler tsi.Click, AddressOf Voce_Click
        End Sub

        ''' <summary>
        ''' Il controllo che ha il fuoco nel form attivo (o in quello dei menu): anche in un pannello ancorato o nella
        ''' casella di una barra, non solo nel figlio MDI attivo.
        ''' </summary>
        Private Function ControlloAttivo() As Control
            Dim frm As Form = If(Form.ActiveForm, If(mBarra Is Nothing, Nothing, mBarra.FindForm()))
            Dim ctl As Control = If(frm Is Nothing, Nothing, ConFuoco(frm))
            ' Sotto Mono il menu aperto prende il fuoco: vale l'ultimo controllo che lo aveva
            If ctl IsNot Nothing AndAlso Not TypeOf ctl Is ToolStrip Then mUltimo = ctl
            If mUltimo IsNot Nothing AndAlso mUltimo.IsDisposed Then mUltimo = Nothing
            Return mUltimo
        End Function

        Private Shared Function ConFuoco(ByVal ctl As Control) As Control
            If ctl.Focused Then Return ctl
            For Each c As Control In ctl.Controls
                Dim f As Control = ConFuoco(c)
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function

        Private Shared Function Possibile(ByVal ctl As Control, ByVal cmd As enComando) As Boolean
            Dim tb As TextBoxBase = TryCast(ctl, TextBoxBase)
            If tb Is Nothing Then Return False
            Select Case cmd
                Case enComando.Annulla : Return tb.CanUndo AndAlso Not tb.ReadOnly
                Case enComando.Ripeti : Return TypeOf tb Is RichTextBox AndAlso DirectCast(tb, RichTextBox).CanRedo
                Case enComando.Taglia, enComando.Elimina : Return tb.SelectionLength > 0 AndAlso Not tb.ReadOnly
                Case enComando.Copia : Return tb.SelectionLength > 0
                Case enComando.Incolla : Return Not tb.ReadOnly AndAlso Clipboard.ContainsText()
                Case enComando.SelezionaTutto : Return tb.TextLength > 0
            End Select
            Return False
        End Function

        Private Sub Aggiorna(ByVal sender As Object, ByVal e As EventArgs)
            Dim ctl As Control = ControlloAttivo()
            For Each tsi As ToolStripItem In mVoci
                tsi.Enabled = Possibile(ctl, CType(CInt(tsi.Tag), enComando))
            Next
        End Sub

        Private Sub Voce_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim ctl As Control = ControlloAttivo()
            Dim cmd As enComando = CType(CInt(DirectCast(sender, ToolStripItem).Tag), enComando)
            If Not Possibile(ctl, cmd) Then Return
            Dim tb As TextBoxBase = DirectCast(ctl, TextBoxBase)
            Select Case cmd
                Case enComando.Annulla : tb.Undo()
                Case enComando.Ripeti : DirectCast(tb, RichTextBox).Redo()
                Case enComando.Taglia : tb.Cut()
                Case enComando.Copia : tb.Copy()
                Case enComando.Incolla : tb.Paste()
                Case enComando.Elimina : tb.SelectedText = String.Empty
                Case enComando.SelezionaTutto : tb.SelectAll()
            End Select
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler Application.Idle, AddressOf Aggiorna
            For Each mnu As ToolStripMenuItem In mMenu
                RemoveHandler mnu.DropDownOpening, AddressOf Aggiorna
            Next
            For Each tsi As ToolStripItem In mVoci
                RemoveHandler tsi.Click, AddressOf Voce_Click
            Next
            mVoci.Clear()
            mMenu.Clear()
        End Sub

    End Class

End Namespace
