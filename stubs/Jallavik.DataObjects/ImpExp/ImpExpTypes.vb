' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library): the types that go with
' the export/import command — its interface, operation states, progress and conflict feedback.
Namespace Jallavik.DataObjects.Library

    ''' <summary>
    ''' Stato dell'operazione. Le form lo chiamano con nomi diversi: i nomi di uno stesso stato hanno
    ''' lo stesso valore.
    ''' </summary>
    Public Enum enImpExpOperationState
        NotSet = 0
        inizialize = 0
        Start = 0
        Idle = 0
        LoadingFile = 1
        SavingFile = 1
        Save = 1
        BeforeExecute = 1
        ValidatingFile = 2
        CheckingFormat = 2
        Check = 2
        LoadSchema = 2
        Working = 3
        Saving = 3
        Load = 3
        Execute = 3
        Completed = 4
        Finished = 4
        IsCompleted = 4
        Failed = 5
        Aborted = 5
        Abort = 5
        ImportStopped = 5
    End Enum

    ''' <summary>
    ''' Risposta dell'utente quando un elemento importato esiste già nel database.
    ''' </summary>
    Public Enum enUserFeedback
        eUserSkip = 1
        eUserOverwrite = 2
        eUserOverwriteNew = 3
        eUserCreateCopy = 4
    End Enum

    Public Interface ICommandExporter
        Property OperationState() As enImpExpOperationState
    End Interface

    ''' <summary>
    ''' Elemento in conflitto: dati del file (Table, CI, dtCreazione, dtModifica) e del database.
    ''' </summary>
    Public Class RequestUserFeedBackEventArgs
        Inherits EventArgs

        Public Property UserFeedBack() As enUserFeedback
        Public Property SkipFeedBack() As Boolean
        Public ReadOnly Property ExternalData() As Dictionary(Of String, String)
        Public ReadOnly Property DatabaseData() As Dictionary(Of String, String)

        Public Sub New(ByVal dicExt As Dictionary(Of String, String), ByVal dicDB As Dictionary(Of String, String), ByVal eDefault As enUserFeedback)
            ExternalData = dicExt
            DatabaseData = dicDB
            UserFeedBack = eDefault
        End Sub
    End Class

    ''' <summary>
    ''' Avanzamento di un comando: ItemCount elementi, GlobalProgress da 0 a 100.
    ''' </summary>
    Public Class CommandProgress

        Public Event ExceptionThrown As ExceptionThrownEventHandler(Of ExceptionThrownEventArgs)
        Public Event ProgressChanged As EventHandler

        Private mCommand As DataObjectCommand
        Private dGlobal As Double

        Public Property ItemCount() As Integer

        Public ReadOnly Property GlobalProgress() As Double
            Get
                Return dGlobal
            End Get
        End Property

        Friend Sub New(ByVal cmd As DataObjectCommand)
            mCommand = cmd
        End Sub

        Friend Sub SetProgress(ByVal dValue As Double)
            dGlobal = Math.Max(0, Math.Min(100, dValue))
            RaiseEvent ProgressChanged(mCommand, EventArgs.Empty)
        End Sub
    End Class

End Namespace
