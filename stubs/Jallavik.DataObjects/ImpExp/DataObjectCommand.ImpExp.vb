' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library.DataObjectCommand): the
' members of every command that the export/import forms read (state, progress, cancel).
Namespace Jallavik.DataObjects.Library

    Partial Public Class DataObjectCommand

        Public Event OperationStateChanged As EventHandler

        Private eState As enImpExpOperationState = enImpExpOperationState.NotSet
        Private oProgress As CommandProgress

        Public Property Canceled() As Boolean

        Public Property OperationState() As enImpExpOperationState
            Get
                Return eState
            End Get
            Set(ByVal value As enImpExpOperationState)
                If value <> eState Then
                    eState = value
                    RaiseEvent OperationStateChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public ReadOnly Property Progress() As CommandProgress
            Get
                If oProgress Is Nothing Then oProgress = New CommandProgress(Me)
                Return oProgress
            End Get
        End Property

    End Class

End Namespace
