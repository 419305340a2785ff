' Stand-in for the framework's ucCustomPaintTextBox: laid over a TextBox, it shows the grey cue text ShadowText
' while the box is empty and without focus, and tells which keys are down (GetAsyncKeyState) from the keys the box
' has seen pressed (from PreviewKeyDown, so the key being pressed counts too), since user32 is not to be had here.
Namespace Jallavik.Framework.UI

    Public Class ucCustomPaintTextBox
        Inherits Label

        Private ReadOnly mTextBox As TextBox
        Private ReadOnly mTasti As New HashSet(Of Keys)

        Public Sub New(ByVal tb As TextBox)
            mTextBox = tb
            Me.ForeColor = SystemColors.GrayText
            Me.BackColor = tb.BackColor
            Me.Dock = DockStyle.Fill
            Me.TextAlign = ContentAlignment.MiddleLeft
            Me.Cursor = Cursors.IBeam
            tb.Controls.Add(Me)
            AddHandler tb.TextChanged, AddressOf Aggiorna
            AddHandler tb.GotFocus, AddressOf Aggiorna
            AddHandler tb.LostFocus, AddressOf Aggiorna
            AddHandler tb.PreviewKeyDown, Sub(s As Object, e As PreviewKeyDownEventArgs) mTasti.Add(e.KeyCode)
            AddHandler tb.KeyUp, Sub(s As Object, e As KeyEventArgs) mTasti.Remove(e.KeyCode)
            Aggiorna(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Il testo grigio mostrato nella casella vuota.
        ''' </summary>
        Public Property ShadowText As String
            Get
                Return Me.Text
            End Get
            Set(ByVal value As String)
                Me.Text = value
            End Set
        End Property

        ''' <summary>
        ''' &amp;H8000 se il tasto è premuto. Dei tasti modificatori destro e sinistro non si sa il lato: vale il tasto premuto.
        ''' </summary>
        Public Function GetAsyncKeyState(ByVal vKey As Keys) As Short
            Dim boGiu As Boolean
            Select Case vKey
                Case Keys.LShiftKey, Keys.RShiftKey, Keys.ShiftKey : boGiu = (Control.ModifierKeys And Keys.Shift) <> 0
                Case Keys.LControlKey, Keys.RControlKey, Keys.ControlKey : boGiu = (Control.ModifierKeys And Keys.Control) <> 0
                Case Keys.LMenu, Keys.RMenu, Keys.Menu : boGiu = (Control.ModifierKeys And Keys.Alt) <> 0
                Case Else : boGiu = mTasti.Contains(vKey)
            End Select
            Return If(boGiu, &H8000S, 0S)
        End Function

        Private Sub Aggiorna(ByVal sender As Object, ByVal e As EventArgs)
            Me.Visible = mTextBox.TextLength = 0 AndAlso Not mTextBox.Focused
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            mTextBox.Focus()
            MyBase.OnClick(e)
        End Sub

    End Class

End Namespace
