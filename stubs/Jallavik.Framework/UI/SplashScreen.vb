' Stand-in for the maker's framework (Jallavik.Framework.UI.SplashScreen): the start-up window with a
' status line.
Namespace Jallavik.Framework.UI

    Public NotInheritable Class SplashScreen

        Private Shared mForm As Form
        Private Shared mStatus As Label

        ''' <summary>
        ''' Mostra la finestra di avvio con il nome del programma.
        ''' </summary>
        Public Shared Sub ShowSplash(Optional ByVal imgLogo As Image = Nothing)
            If mForm IsNot Nothing Then Return
            mForm = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen,
                                   .Size = New Size(420, 200), .ShowInTaskbar = False, .TopMost = True, .BackColor = Color.White}
            mStatus = New Label With {.Dock = DockStyle.Bottom, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}
            mForm.Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text = Application.ProductName, .Image = imgLogo,
                                               .Font = New Font(SystemFonts.DefaultFont.FontFamily, 18), .TextAlign = ContentAlignment.MiddleCenter})
            mForm.Controls.Add(mStatus)
            mForm.Show()
            Application.DoEvents()
        End Sub

        Public Shared Sub SetStatus(ByVal sText As String)
            If mForm Is Nothing Then Return
            mStatus.Text = sText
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
