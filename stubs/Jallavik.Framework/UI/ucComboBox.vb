' Stand-in for the framework's ucComboBox: a combo that draws, indented, the icon of each item before its text
' (the icon index or key read from the item's DisplayIconMember).
Namespace Jallavik.Framework.UI

    Public Class ucComboBox
        Inherits ComboBox

        Public Property DisplayIconMember As String
        Public Property ImageList As ImageList
        Public Property Indent As Integer

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim oItem As Object = Items(e.Index)
                Dim x As Integer = e.Bounds.X + Indent
                If ImageList IsNot Nothing AndAlso Not String.IsNullOrEmpty(DisplayIconMember) Then
                    Dim oIcona As Object = FilterItemOnProperty(oItem, DisplayIconMember)
                    Dim img As Image = Nothing
                    If TypeOf oIcona Is Integer AndAlso CInt(oIcona) >= 0 AndAlso CInt(oIcona) < ImageList.Images.Count Then
                        img = ImageList.Images(CInt(oIcona))
                    ElseIf TypeOf oIcona Is String AndAlso ImageList.Images.ContainsKey(CStr(oIcona)) Then
                        img = ImageList.Images(CStr(oIcona))
                    End If
                    If img IsNot Nothing Then e.Graphics.DrawImage(img, x, e.Bounds.Y, e.Bounds.Height, e.Bounds.Height)
                    x += e.Bounds.Height + 2
                End If
                TextRenderer.DrawText(e.Graphics, GetItemText(oItem), e.Font, New Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height), e.ForeColor, _
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
