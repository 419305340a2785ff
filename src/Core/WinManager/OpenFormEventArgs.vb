Imports System.Windows.Forms

Namespace Core.WinManager

    ''' <summary>
    ''' Gestore degli eventi di apertura finestra (eOpenForm dei pannelli e delle home).
    ''' </summary>
    Public Delegate Sub OpenFormEventHandler(Of T As OpenFormEventArgs)(ByVal sender As Object, ByVal e As T)

    ''' <summary>
    ''' Richiesta di apertura di una finestra su un oggetto (nome della tabella o del documento).
    ''' Parameters parte vuoto: i chiamanti lo riempiono o lo sostituiscono.
    ''' </summary>
    Public Class OpenFormEventArgs
        Inherits EventArgs

        Private sObject As String
        Private gGUID As Guid
        Private dicPara As New Dictionary(Of String, Object)

        Protected Sub New(ByVal sObject As String, ByVal gGUID As Guid)
            Me.sObject = sObject
            Me.gGUID = gGUID
        End Sub

        Public ReadOnly Property [Object]() As String
            Get
                Return sObject
            End Get
        End Property

        Public ReadOnly Property GUID() As Guid
            Get
                Return gGUID
            End Get
        End Property

        Public Property Parameters() As Dictionary(Of String, Object)
            Get
                Return dicPara
            End Get
            Set(ByVal value As Dictionary(Of String, Object))
                dicPara = value
            End Set
        End Property

        Public ReadOnly Property HasParameters() As Boolean
            Get
                Return dicPara IsNot Nothing AndAlso dicPara.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Valore del parametro sKey, o Nothing se manca.
        ''' </summary>
        Friend Function Parametro(ByVal sKey As String) As Object
            Dim o As Object = Nothing
            If dicPara IsNot Nothing Then dicPara.TryGetValue(sKey, o)
            Return o
        End Function

    End Class

    ''' <summary>
    ''' Finestra proprietà (PRO): una riga, nuova (GUID vuoto) o esistente. FormResult è il risultato del dialogo.
    ''' </summary>
    Public Class OpenProFormEventArgs
        Inherits OpenFormEventArgs

        Private drResult As DialogResult = DialogResult.None

        Public Sub New(ByVal sObject As String)
            MyBase.New(sObject, Guid.Empty)
        End Sub

        Public Sub New(ByVal sObject As String, ByVal gGUID As Guid)
            MyBase.New(sObject, gGUID)
        End Sub

        Public Property FormResult() As DialogResult
            Get
                Return drResult
            End Get
            Set(ByVal value As DialogResult)
                drResult = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Finestra gestione (MAN). Come la usano i chiamanti: ("Azienda","Progetto") elenca i progetti
    ''' dell'azienda GUIDP; con il secondo argomento vuoto si elenca il primo oggetto.
    ''' sFilter è una condizione sulle righe elencate.
    ''' </summary>
    Public Class OpenManFormEventArgs
        Inherits OpenFormEventArgs

        Private sObjectParent As String
        Private sFilter As String

        Public Sub New(ByVal sObject As String)
            Me.New(sObject, String.Empty, String.Empty)
        End Sub

        Public Sub New(ByVal sObject As String, ByVal sObjectParent As String)
            Me.New(sObject, sObjectParent, String.Empty)
        End Sub

        Public Sub New(ByVal sObject As String, ByVal sObjectParent As String, ByVal sFilter As String)
            MyBase.New(sObject, Guid.Empty)
            Me.sObjectParent = If(sObjectParent, String.Empty)
            Me.sFilter = If(sFilter, String.Empty)
        End Sub

        Public ReadOnly Property ObjectParent() As String
            Get
                Return sObjectParent
            End Get
        End Property

        Public ReadOnly Property Filter() As String
            Get
                Return sFilter
            End Get
        End Property

        ''' <summary>
        ''' L'oggetto elencato: il secondo argomento, o il primo se il secondo è vuoto.
        ''' </summary>
        Public ReadOnly Property ObjectListed() As String
            Get
                Return If(sObjectParent = String.Empty, Me.Object, sObjectParent)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Finestra documento (DOC, frmDoc): le righe dell'oggetto per il GUID dato.
    ''' </summary>
    Public Class OpenDocFormEventArgs
        Inherits OpenFormEventArgs

        Public Sub New(ByVal sObject As String)
            MyBase.New(sObject, Guid.Empty)
        End Sub

        Public Sub New(ByVal sObject As String, ByVal gGUID As Guid)
            MyBase.New(sObject, gGUID)
        End Sub

    End Class

End Namespace
