' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library.ExceptionThrownEventArgs and
' ExceptionThrownEventHandler): the exception a running command reports to its caller.
Namespace Jallavik.DataObjects.Library

    Public Delegate Sub ExceptionThrownEventHandler(Of TEventArgs)(ByVal sender As DataObjectCommand, ByVal e As TEventArgs)

    Public Class ExceptionThrownEventArgs
        Inherits EventArgs

        Private mException As Exception

        Public Sub New(ByVal ex As Exception)
            mException = ex
        End Sub

        Public ReadOnly Property Exception() As Exception
            Get
                Return mException
            End Get
        End Property

    End Class

End Namespace
