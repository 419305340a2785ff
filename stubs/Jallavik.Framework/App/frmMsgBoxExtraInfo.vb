' Stand-in for the maker's framework (Jallavik.Framework.App.frmMsgBoxExtraInfo): a modal box showing a
' long text (Info), read-only when ReadOnlyInfo is set.
Namespace Jallavik.Framework.App

    Public Class frmMsgBoxExtraInfo
        Inherits Form

        Private txtInfo As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        Private buOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}

        Public Sub New()
            Text = Application.ProductName
            ClientSize = New Size(420, 260)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(txtInfo)
            Controls.Add(buOk)
            AcceptButton = buOk
            If BaseApp.Current IsNot Nothing Then BaseApp.Current.ApplyStyle(Me)
        End Sub

        Public Property Info() As String
            Get
                Return txtInfo.Text
            End Get
            Set(ByVal value As String)
                txtInfo.Text = value
            End Set
        End Property

        Public Property ReadOnlyInfo() As Boolean
            Get
                Return txtInfo.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                txtInfo.ReadOnly = value
            End Set
        End Property

    End Class

End Namespace
