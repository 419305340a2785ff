' Stand-in for the framework's about box: the application's title, version and copyright, its images and the
' product's web address (opened on a click).
Imports System.Reflection
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.UI

    Public Class frmAbout
        Inherits Form

        Private ReadOnly picGrande As New PictureBox With {.Dock = DockStyle.Left, .Width = 160, .SizeMode = PictureBoxSizeMode.Zoom}
        Private ReadOnly picPiccola As New PictureBox With {.Size = New Size(32, 32), .Location = New Point(170, 12), .SizeMode = PictureBoxSizeMode.Zoom}
        Private ReadOnly lnkURL As New LinkLabel With {.AutoSize = True, .Location = New Point(170, 120)}

        Public Sub New()
            Dim asm As Assembly = If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
            Dim atCopyright = CType(Attribute.GetCustomAttribute(asm, GetType(AssemblyCopyrightAttribute)), AssemblyCopyrightAttribute)
            Me.Text = BaseApp.GetString("Informazioni su") & " " & Application.ProductName
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(480, 200)
            Dim buOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(390, 165)}
            Controls.AddRange(New Control() {picGrande, picPiccola, lnkURL, buOk, _
                New Label With {.Text = Application.ProductName, .AutoSize = True, .Location = New Point(210, 16), .Font = New Font(Font.FontFamily, 12, FontStyle.Bold)}, _
                New Label With {.Text = BaseApp.GetString("Versione") & " " & Application.ProductVersion, .AutoSize = True, .Location = New Point(170, 60)}, _
                New Label With {.Text = If(atCopyright Is Nothing, String.Empty, atCopyright.Copyright), .AutoSize = True, .Location = New Point(170, 85)}})
            Me.AcceptButton = buOk
            AddHandler lnkURL.LinkClicked, Sub() BaseApp.OpenURL(lnkURL.Text)
        End Sub

        Public Sub SetImages(ByVal imgSmall As Image, ByVal imgLarge As Image)
            picPiccola.Image = imgSmall
            picGrande.Image = imgLarge
        End Sub

        Public Property URL As String
            Get
                Return lnkURL.Text
            End Get
            Set(ByVal value As String)
                lnkURL.Text = value
            End Set
        End Property

    End Class

End Namespace
