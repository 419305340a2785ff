' Stand-in for the framework's frmMsgBox: a message box set up through its properties (title, heading, text and
' the MsgBoxStyle-like Buttons value, 80 being a fatal error) that returns the button pressed.
Namespace Jallavik.Framework.App

    Public Class frmMsgBox
        Inherits Form

        Private Const FatalException As Integer = 80
        Private Shared ReadOnly Testi As New Dictionary(Of DialogResult, String) From {{DialogResult.OK, "OK"}, {DialogResult.Cancel, "Annulla"}, _
            {DialogResult.Abort, "Interrompi"}, {DialogResult.Retry, "Riprova"}, {DialogResult.Ignore, "Ignora"}, {DialogResult.Yes, "Sì"}, {DialogResult.No, "No"}}

        Public Property TitleWIN As String
        Public Property TitlePrompt As String
        Public Property Prompt As String
        Public Property Buttons As Integer

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Me.Text = TitleWIN
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.AutoSize = True
            Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim ico As Icon = Nothing
            Select Case Buttons And &HF0
                Case FatalException, MsgBoxStyle.Critical : ico = SystemIcons.Error
                Case MsgBoxStyle.Question : ico = SystemIcons.Question
                Case MsgBoxStyle.Exclamation : ico = SystemIcons.Exclamation
                Case MsgBoxStyle.Information : ico = SystemIcons.Information
            End Select
            Dim tab As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .Padding = New Padding(10), .Dock = DockStyle.Fill}
            If ico IsNot Nothing Then tab.Controls.Add(New PictureBox With {.Image = ico.ToBitmap(), .Size = New Size(36, 36)}, 0, 0)
            tab.Controls.Add(New Label With {.Text = TitlePrompt, .AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .MaximumSize = New Size(420, 0)}, 1, 0)
            tab.Controls.Add(New Label With {.Text = Prompt, .AutoSize = True, .MaximumSize = New Size(420, 0)}, 1, 1)
            Dim flp As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Fill}
            ' A fatal error can only be acknowledged.
            Dim risposte() As DialogResult
            Select Case If((Buttons And &HF0) = FatalException, 0, Buttons And &HF)
                Case MsgBoxStyle.OkCancel : risposte = {DialogResult.OK, DialogResult.Cancel}
                Case MsgBoxStyle.AbortRetryIgnore : risposte = {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case MsgBoxStyle.YesNoCancel : risposte = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MsgBoxStyle.YesNo : risposte = {DialogResult.Yes, DialogResult.No}
                Case MsgBoxStyle.RetryCancel : risposte = {DialogResult.Retry, DialogResult.Cancel}
                Case Else : risposte = {DialogResult.OK}
            End Select
            For Each r As DialogResult In risposte.Reverse()
                flp.Controls.Add(New Button With {.Text = BaseApp.GetString(Testi(r)), .DialogResult = r})
            Next
            tab.Controls.Add(flp, 1, 2)
            Controls.Add(tab)
            MyBase.OnLoad(e)
        End Sub

    End Class

End Namespace
