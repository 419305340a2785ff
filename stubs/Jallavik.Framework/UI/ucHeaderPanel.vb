' Stand-in for the framework's ucHeaderPanel: a panel with a gradient background, a border and a caption bar
' (gradient, icon and text) above its contents.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace Jallavik.Framework.UI

    Public Enum BorderStyles
        None
        Normal
    End Enum

    ''' <summary>
    ''' Dove sta il testo nella barra del titolo.
    ''' </summary>
    Public Enum CaptionPositions
        Left
        Center
        Right
    End Enum

    Public Class ucHeaderPanel
        Inherits Panel

        Private mCaptionHeight As Integer = 24
        Private mCaptionVisible As Boolean = True

        Public Property BorderColor As Color = SystemColors.ActiveCaption
        Public Shadows Property BorderStyle As BorderStyles = BorderStyles.Normal
        Public Property CaptionBeginColor As Color = SystemColors.InactiveCaption
        Public Property CaptionEndColor As Color = SystemColors.ActiveCaption
        Public Property CaptionFont As Font = SystemFonts.CaptionFont
        Public Property CaptionGradientDirection As LinearGradientMode = LinearGradientMode.Vertical
        Public Property CaptionPosition As CaptionPositions = CaptionPositions.Left
        Public Property CaptionText As String = String.Empty
        Public Property GradientDirection As LinearGradientMode = LinearGradientMode.Vertical
        Public Property GradientStart As Color = SystemColors.Window
        Public Property GradientEnd As Color = SystemColors.Window
        Public Property PanelIcon As Image
        Public Property PanelIconVisible As Boolean
        Public Property TextAntialias As Boolean = True

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            AggiornaMargini()
        End Sub

        Public Property CaptionHeight As Integer
            Get
                Return mCaptionHeight
            End Get
            Set(ByVal value As Integer)
                mCaptionHeight = value
                AggiornaMargini()
            End Set
        End Property

        Public Property CaptionVisible As Boolean
            Get
                Return mCaptionVisible
            End Get
            Set(ByVal value As Boolean)
                mCaptionVisible = value
                AggiornaMargini()
            End Set
        End Property

        ''' <summary>
        ''' I controlli contenuti stanno sotto la barra del titolo e dentro il bordo.
        ''' </summary>
        Private Sub AggiornaMargini()
            Padding = New Padding(1, If(mCaptionVisible, mCaptionHeight, 0) + 1, 1, 1)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim r As Rectangle = ClientRectangle
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using b As New LinearGradientBrush(r, GradientStart, GradientEnd, GradientDirection)
                e.Graphics.FillRectangle(b, r)
            End Using
            If mCaptionVisible AndAlso mCaptionHeight > 0 Then
                Dim rCap As New Rectangle(0, 0, r.Width, mCaptionHeight)
                Using b As New LinearGradientBrush(rCap, CaptionBeginColor, CaptionEndColor, CaptionGradientDirection)
                    e.Graphics.FillRectangle(b, rCap)
                End Using
                Dim x As Integer = 4
                If PanelIconVisible AndAlso PanelIcon IsNot Nothing Then
                    e.Graphics.DrawImage(PanelIcon, x, (mCaptionHeight - 16) \ 2, 16, 16)
                    x += 20
                End If
                e.Graphics.TextRenderingHint = If(TextAntialias, TextRenderingHint.AntiAlias, TextRenderingHint.SystemDefault)
                Using sf As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, _
                        .Alignment = If(CaptionPosition = CaptionPositions.Left, StringAlignment.Near, If(CaptionPosition = CaptionPositions.Center, StringAlignment.Center, StringAlignment.Far))}
                    e.Graphics.DrawString(CaptionText, CaptionFont, SystemBrushes.ActiveCaptionText, New RectangleF(x, 0, rCap.Width - x - 4, rCap.Height), sf)
                End Using
            End If
            If BorderStyle = BorderStyles.Normal Then
                Using p As New Pen(BorderColor)
                    e.Graphics.DrawRectangle(p, 0, 0, r.Width - 1, r.Height - 1)
                End Using
            End If
            MyBase.OnPaint(e)
        End Sub

    End Class

End Namespace
