' Stand-in for the maker's framework (Jallavik.Framework.Users): the authorizations of the users, kept
' in the database (library fraAutorizzazione, grants UtenteAutorizzazione).
Imports System.ComponentModel
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.Users

    Public Enum enRuoliUtente
        [Nothing] = 0
        Guest = 1
        [Operator] = 2
        Administrator = 3
        Programmer = 4
        Root = 5
    End Enum

    Public Enum enValoreAutorizzazione
        Mai = 0
        Sempre = &HFF
    End Enum

    ''' <summary>
    ''' Esito di una richiesta di autorizzazione: risposta dell'utente e risultato per il chiamante.
    ''' </summary>
    Public Enum enAutorizzazioneElevata
        Mai = 0
        SoloAttuale
        Prossimamente
        Sempre
        Autorizzato
        NecessitaPassword
        NonAutorizzato
    End Enum

    ''' <summary>
    ''' Le autorizzazioni per oggetto (ID della libreria fraAutorizzazione).
    ''' </summary>
    Public Enum enumAuthorizations
        EditProgetto = 1100
    End Enum

    Public Class clAutorizzazioneUtente

        Private mGUIDs As Dictionary(Of Guid, enValoreAutorizzazione)

        Public Property ID() As Integer
        Public Property DS() As String
        Public Property Valore() As enValoreAutorizzazione

        Public Sub New(ByVal iID As Integer, ByVal sDS As String, ByVal iValore As enValoreAutorizzazione)
            ID = iID
            DS = sDS
            Valore = iValore
        End Sub

        ''' <summary>
        ''' Gli oggetti (GUID) per cui l'utente ha questa autorizzazione, con il valore concesso; Nothing se nessuno.
        ''' </summary>
        Public Function GetGUIDDictionary() As Dictionary(Of Guid, enValoreAutorizzazione)
            Return mGUIDs
        End Function

        Friend Sub AddGUID(ByVal g As Guid, ByVal iValore As enValoreAutorizzazione)
            If mGUIDs Is Nothing Then mGUIDs = New Dictionary(Of Guid, enValoreAutorizzazione)
            mGUIDs(g) = iValore
        End Sub

        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(DS), ID.ToString(), BaseApp.GetString(DS))
        End Function

    End Class

    Public Class RequestUserAuthorizationEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal auth As clAutorizzazioneUtente)
            RequiredAuthorization = auth
            UserFeedBack = enAutorizzazioneElevata.Mai
        End Sub

        Public Property RequiredAuthorization() As clAutorizzazioneUtente
        Public Property UserFeedBack() As enAutorizzazioneElevata
        Public Property UserAuthorizing() As clUtente

    End Class

End Namespace
