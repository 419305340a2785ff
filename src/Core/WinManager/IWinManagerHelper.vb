Namespace Core.WinManager

    ''' <summary>
    ''' Pannelli ad albero (archivio, normativa, check list) a cui WinMan passa ricarica e ricerca,
    ''' e che chiedono l'apertura delle finestre con eOpenForm.
    ''' </summary>
    Public Interface IWinManagerHelper

        Event eOpenForm As OpenFormEventHandler(Of OpenFormEventArgs)

        Function ReloadTree(ByVal sOggetto As String, ByVal gGUID As Guid) As Boolean

        Function EnsureVisibleInTree(ByVal sOggetto As String, ByVal gGUID As Guid, ByVal boEventi As Boolean, ByVal boEspandi As Boolean) As Boolean

        Function EnsureVisibleInTree(ByVal nObject As Object) As Boolean

    End Interface

End Namespace
