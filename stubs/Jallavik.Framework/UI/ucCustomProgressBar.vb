' Stand-in for the framework's ucCustomProgressBar: a progress bar that also writes its percentage on itself.
Namespace Jallavik.Framework.UI

    Public Class ucCustomProgressBar
        Inherits ProgressBar

        Public Shadows Property Value As Integer
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Integer)
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, value))
                Refresh()
            End Set
        End Property

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = &HF Then
                Using g As Graphics = CreateGraphics()
                    TextRenderer.DrawText(g, String.Format("{0}%", CInt(100 * (MyBase.Value - Minimum) / Math.Max(1, Maximum - Minimum))), Font, ClientRectangle, ForeColor, _
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                End Using
            End If
        End Sub

    End Class

End Namespace
