' Stand-in for the framework's HtmlToolTip: a tool tip whose text is HTML; drawn (OwnerDraw) as the text without
' its tags, line breaks where the HTML breaks lines.
Imports System.Net
Imports System.Text.RegularExpressions

Namespace Jallavik.Framework.UI.Html

    Public Class HtmlToolTip
        Inherits ToolTip

        Public Sub New()
            AddHandler Popup, AddressOf HtmlToolTip_Popup
            AddHandler Draw, AddressOf HtmlToolTip_Draw
        End Sub

        Private Shared Function TestoPiano(ByVal sHtml As String) As String
            Dim s As String = Regex.Replace(If(sHtml, String.Empty), "<\s*(br|/p|/div|/li|/tr|/h\d)\s*/?>", vbCrLf, RegexOptions.IgnoreCase)
            Return WebUtility.HtmlDecode(Regex.Replace(s, "<[^>]*>", String.Empty)).Trim()
        End Function

        Private Sub HtmlToolTip_Popup(ByVal sender As Object, ByVal e As PopupEventArgs)
            If Not OwnerDraw Then Return
            Dim sz As Size = TextRenderer.MeasureText(TestoPiano(GetToolTip(e.AssociatedControl)), SystemFonts.StatusFont, New Size(400, 0), TextFormatFlags.WordBreak)
            e.ToolTipSize = New Size(sz.Width + 8, sz.Height + 6)
        End Sub

        Private Sub HtmlToolTip_Draw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs)
            e.DrawBackground()
            e.DrawBorder()
            TextRenderer.DrawText(e.Graphics, TestoPiano(e.ToolTipText), SystemFonts.StatusFont, Rectangle.Inflate(e.Bounds, -4, -3), SystemColors.InfoText, TextFormatFlags.WordBreak)
        End Sub

    End Class

End Namespace
