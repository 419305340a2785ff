' Stand-in for the framework's rtfDataGridView: a DataGridView whose cells holding RTF text show that text
' without its markup.
Namespace Jallavik.Framework.UI.RTF

    Public Class rtfDataGridView
        Inherits DataGridView

        Private ReadOnly rtfConverti As New RichTextBox

        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            Dim s As String = TryCast(e.Value, String)
            If s IsNot Nothing AndAlso s.StartsWith("{\rtf", StringComparison.Ordinal) Then
                Try
                    rtfConverti.Rtf = s
                    e.Value = rtfConverti.Text
                    e.FormattingApplied = True
                Catch ex As ArgumentException
                    ' Not valid RTF: shown as it is.
                End Try
            End If
            MyBase.OnCellFormatting(e)
        End Sub

    End Class

End Namespace
