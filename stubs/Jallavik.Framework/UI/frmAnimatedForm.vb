' Stand-in for the framework's frmAnimatedForm: a small borderless window that cycles its frames and moves by
' IncrementX/IncrementY at each frame, bouncing (and turning its frames) at the screen's edges; a click closes it.
Namespace Jallavik.Framework.UI

    Public Class frmAnimatedForm
        Inherits Form

        Private ReadOnly mFrames As List(Of Image)
        Private WithEvents timFrame As New Timer With {.Interval = 120}
        Private mFrame As Integer

        Public Property IncrementX As Integer
        Public Property IncrementY As Integer

        Public Sub New(ByVal lstFrames As List(Of Image))
            mFrames = lstFrames
            Me.FormBorderStyle = FormBorderStyle.None
            Me.ShowInTaskbar = False
            Me.TopMost = True
            Me.StartPosition = FormStartPosition.Manual
            Me.BackColor = Color.Magenta
            Me.TransparencyKey = Color.Magenta
            Me.BackgroundImageLayout = ImageLayout.Stretch
            If mFrames.Count > 0 AndAlso mFrames(0) IsNot Nothing Then
                Me.ClientSize = mFrames(0).Size
                Me.BackgroundImage = mFrames(0)
            End If
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            timFrame.Start()
        End Sub

        Private Sub timFrame_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timFrame.Tick
            Dim rSchermo As Rectangle = Screen.FromControl(Me).Bounds
            If (Left + IncrementX < rSchermo.Left) OrElse (Right + IncrementX > rSchermo.Right) Then
                IncrementX = -IncrementX
                For Each img As Image In mFrames
                    img.RotateFlip(RotateFlipType.RotateNoneFlipX)
                Next
            End If
            If (Top + IncrementY < rSchermo.Top) OrElse (Bottom + IncrementY > rSchermo.Bottom) Then IncrementY = -IncrementY
            Location = New Point(Left + IncrementX, Top + IncrementY)
            If mFrames.Count > 0 Then
                mFrame = (mFrame + 1) Mod mFrames.Count
                Me.BackgroundImage = mFrames(mFrame)
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Close()
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            timFrame.Stop()
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
