' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library.DataObjectCommand): the
' command a data object runs, by name, with its key, its tables and the fill options of each table.
Namespace Jallavik.DataObjects.Library

    Partial Public Class DataObjectCommand

        Private mName As String
        Private mChildTables As New List(Of String)
        Private dicLoadParameters As New Dictionary(Of String, DataObjectLoadParameters)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal sName As String)
            mName = sName
        End Sub

        Public Sub New(ByVal sName As String, ByVal oKeyValue As Object, ByVal ParamArray arrChildTables() As String)
            mName = sName
            KeyValue = oKeyValue
            If arrChildTables IsNot Nothing Then mChildTables.AddRange(arrChildTables)
        End Sub

        ''' <summary>
        ''' Il nome del comando nelle definizioni del data object.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property

        ''' <summary>
        ''' La chiave su cui il comando lavora (parametro @KeyValue); Nothing per tutte le righe (Fill la rende Guid.Empty).
        ''' </summary>
        Public Property KeyValue() As Object

        ''' <summary>
        ''' Le tabelle che il comando riempie o salva, nell'ordine.
        ''' </summary>
        Public ReadOnly Property ChildTables() As List(Of String)
            Get
                Return mChildTables
            End Get
        End Property

        ''' <summary>
        ''' Il risultato dell'ultima esecuzione: le righe lette da Fill, salvate da Update.
        ''' </summary>
        Public Property ReturnValue() As Object

        ''' <summary>
        ''' Le opzioni di caricamento di una tabella; "" vale per le tabelle che non ne hanno di proprie.
        ''' </summary>
        Public ReadOnly Property LoadParameters(ByVal sTable As String) As DataObjectLoadParameters
            Get
                If Not dicLoadParameters.ContainsKey(sTable) Then dicLoadParameters(sTable) = New DataObjectLoadParameters
                Return dicLoadParameters(sTable)
            End Get
        End Property

        Friend Function priLoadParameters(ByVal sTable As String) As DataObjectLoadParameters
            If dicLoadParameters.ContainsKey(sTable) Then Return dicLoadParameters(sTable)
            If dicLoadParameters.ContainsKey(String.Empty) Then Return dicLoadParameters(String.Empty)
            Return New DataObjectLoadParameters
        End Function

        ''' <summary>
        ''' Chiamato da Execute del data object prima del suo lavoro: True quando il comando ha
        ''' svolto da sé il proprio compito (export e import).
        ''' </summary>
        Protected Friend Overridable Function OnExecute(ByVal ds As DataSet) As Boolean
            Return False
        End Function

    End Class

    Public Class DataObjectLoadParameters

        ''' <summary>
        ''' Svuota la tabella prima di riempirla.
        ''' </summary>
        Public Property ClearBeforeFill() As Boolean = True

        Public Property FillLoadOption() As LoadOption = LoadOption.OverwriteChanges

    End Class

End Namespace
