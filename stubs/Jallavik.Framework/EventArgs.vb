' Stand-in for the maker's framework (Jallavik.Framework.EventArgs(Of T), CancelEventArgs(Of T)):
' event arguments carrying a value.
Namespace Jallavik.Framework

    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Property Value() As T

        Public Sub New(ByVal value As T)
            Me.Value = value
        End Sub

    End Class

    Public Class CancelEventArgs(Of T)
        Inherits System.ComponentModel.CancelEventArgs

        Public Property Value() As T

        Public Sub New(ByVal value As T)
            Me.Value = value
        End Sub

    End Class

End Namespace
