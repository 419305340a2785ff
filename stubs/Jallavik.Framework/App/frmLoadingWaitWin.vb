' Stand-in for the maker's framework (Jallavik.Framework.App.frmLoadingWaitWin): the "please wait"
' window shown while a long job runs on the UI thread.
Namespace Jallavik.Framework.App

    Public Class frmLoadingWaitWin
        Inherits Form

        Private Shared mForm As frmLoadingWaitWin

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ControlBox = False
            StartPosition = FormStartPosition.CenterScreen
            Size = New Size(300, 90)
            ShowInTaskbar = False
            TopMost = True
            Text = Application.ProductName
            Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                                         .Text = BaseApp.GetString("Attendere prego...")})
        End Sub

        Public Shared Sub ShowWaitWin()
            If mForm IsNot Nothing Then Return
            mForm = New frmLoadingWaitWin()
            mForm.Show()
            mForm.Refresh()
        End Sub

        Public Shared Sub CloseForm()
            If mForm Is Nothing Then Return
            mForm.Close()
            mForm.Dispose()
            mForm = Nothing
        End Sub

    End Class

End Namespace
