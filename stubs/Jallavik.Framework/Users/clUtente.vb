' Stand-in for the maker's framework (Jallavik.Framework.Users.clUtente): a user of the Utente table, its
' login against the stored password hash, its authorizations and its configuration (UtenteConfigurazione).
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.Users

    Public Class clUtente

        Private Shared mCurrentUser As clUtente = New clUtente(Nothing)
        Private Shared mSystemUser As clUtente
        Private Shared mLibreria As Dictionary(Of Integer, clAutorizzazioneUtente)

        Private mRow As DataRow
        Private mIsLogged As Boolean
        Private mAutorizzazioni As New Dictionary(Of Integer, clAutorizzazioneUtente)
        Private mConfigurazione As DataTable

        Public Event RequestCurrentUserAuthorization(ByVal sender As clUtente, ByVal e As RequestUserAuthorizationEventArgs)
        Public Event RequestAnotherUserAuthorization(ByVal sender As clUtente, ByVal e As RequestUserAuthorizationEventArgs)

        ''' <summary>
        ''' Un utente dalla sua riga della tabella Utente (Nothing: nessun utente).
        ''' </summary>
        Public Sub New(ByVal rowUtente As DataRow)
            mRow = rowUtente
        End Sub

#Region " Condivisi "

        ''' <summary>
        ''' L'utente che usa il programma; prima dell'accesso un utente vuoto, non collegato.
        ''' </summary>
        Public Shared Property CurrentUser() As clUtente
            Get
                Return mCurrentUser
            End Get
            Set(ByVal value As clUtente)
                mCurrentUser = value
            End Set
        End Property

        ''' <summary>
        ''' L'utente di sistema (CI "SYSTEM"), che tiene la configurazione comune a tutti gli utenti.
        ''' </summary>
        Public Shared ReadOnly Property SystemUser() As clUtente
            Get
                If mSystemUser Is Nothing Then
                    Dim dt As DataTable = Leggi("SELECT * FROM Utente WHERE CI = @p0", "SYSTEM")
                    mSystemUser = New clUtente(If(dt.Rows.Count > 0, dt.Rows(0), Nothing))
                End If
                Return mSystemUser
            End Get
        End Property

        ''' <summary>
        ''' La voce della libreria delle autorizzazioni (fraAutorizzazione), Nothing se l'ID non è soggetto ad autorizzazione.
        ''' </summary>
        Public Shared Function LibreriaAutorizzazioni(ByVal iID As Integer) As clAutorizzazioneUtente
            If mLibreria Is Nothing Then
                Dim oLib As New Dictionary(Of Integer, clAutorizzazioneUtente)
                For Each dr As DataRow In Leggi("SELECT ID, DS, Valore FROM fraAutorizzazione").Rows
                    oLib(CInt(dr("ID"))) = New clAutorizzazioneUtente(CInt(dr("ID")), dr("DS").ToString(), CType(If(dr.IsNull("Valore"), enValoreAutorizzazione.Mai, dr("Valore")), enValoreAutorizzazione))
                Next
                mLibreria = oLib
            End If
            Dim a As clAutorizzazioneUtente = Nothing
            mLibreria.TryGetValue(iID, a)
            Return a
        End Function

        ''' <summary>
        ''' L'impronta memorizzata di una password: SHA-256 in esadecimale minuscolo.
        ''' </summary>
        Public Shared Function HashPassword(ByVal sPassword As String) As String
            Using sha As SHA256 = SHA256.Create()
                Dim sb As New StringBuilder()
                For Each b As Byte In sha.ComputeHash(Encoding.UTF8.GetBytes(If(sPassword, "")))
                    sb.Append(b.ToString("x2"))
                Next
                Return sb.ToString()
            End Using
        End Function

        Friend Shared Function Leggi(ByVal sSQL As String, ByVal ParamArray args() As Object) As DataTable
            Dim dt As New DataTable()
            Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Users")
                Using da As New SqlDataAdapter(sSQL, cn)
                    For i As Integer = 0 To args.Length - 1
                        da.SelectCommand.Parameters.AddWithValue("@p" & i, args(i))
                    Next
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        Friend Shared Sub Esegui(ByVal sSQL As String, ByVal ParamArray args() As Object)
            Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Users")
                Using cmd As New SqlCommand(sSQL, cn)
                    For i As Integer = 0 To args.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
                    Next
                    cn.Open()
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region

#Region " Dati dell'utente "

        Public ReadOnly Property UserGUID() As Guid
            Get
                If mRow Is Nothing Then Return Guid.Empty
                Return If(TypeOf mRow("GUID") Is Guid, DirectCast(mRow("GUID"), Guid), New Guid(mRow("GUID").ToString()))
            End Get
        End Property

        ''' <summary>
        ''' Un campo della riga dell'utente ("CI" il nome di accesso, "PasswordNULL" l'indicatore di password vuota...).
        ''' </summary>
        Public ReadOnly Property Campi(ByVal sCampo As String) As String
            Get
                If mRow Is Nothing OrElse Not mRow.Table.Columns.Contains(sCampo) OrElse mRow.IsNull(sCampo) Then Return String.Empty
                Return mRow(sCampo).ToString()
            End Get
        End Property

        Public ReadOnly Property Ruolo() As enRuoliUtente
            Get
                If mRow Is Nothing OrElse mRow.IsNull("Ruolo") Then Return enRuoliUtente.Nothing
                Return CType(mRow("Ruolo"), enRuoliUtente)
            End Get
        End Property

        Public ReadOnly Property IsLogged() As Boolean
            Get
                Return mIsLogged
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return If(Campi("DS") = String.Empty, Campi("CI"), Campi("DS"))
        End Function

        ''' <summary>
        ''' Accesso con la password: la confronta con l'impronta letta ora dal database e carica le autorizzazioni.
        ''' </summary>
        Public Function Login(ByVal sPassword As String) As Boolean
            If mRow Is Nothing Then Return False
            Dim dt As DataTable = Leggi("SELECT * FROM Utente WHERE GUID = @p0", UserGUID)
            If dt.Rows.Count = 0 Then Return False
            mRow = dt.Rows(0)
            Dim sHash As String = Campi("Password")
            If String.IsNullOrEmpty(sHash) Then
                If Not String.IsNullOrEmpty(sPassword) Then Return False
            ElseIf Not String.Equals(sHash, HashPassword(sPassword), StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If
            ' un utente già entrato conferma soltanto la password: restano le concessioni avute fino all'uscita
            If mIsLogged Then Return True
            ' ogni voce della libreria vale per l'utente il suo valore predefinito, salvo le concessioni dell'utente
            mAutorizzazioni.Clear()
            LibreriaAutorizzazioni(0)
            For Each oLib As clAutorizzazioneUtente In mLibreria.Values
                mAutorizzazioni(oLib.ID) = New clAutorizzazioneUtente(oLib.ID, oLib.DS, oLib.Valore)
            Next
            For Each dr As DataRow In Leggi("SELECT ID, GUIDOggetto, Valore FROM UtenteAutorizzazione WHERE GUIDP_Utente = @p0", UserGUID).Rows
                Dim iID As Integer = CInt(dr("ID"))
                Dim a As clAutorizzazioneUtente = Nothing
                If Not mAutorizzazioni.TryGetValue(iID, a) Then
                    a = New clAutorizzazioneUtente(iID, String.Empty, enValoreAutorizzazione.Mai)
                    mAutorizzazioni(iID) = a
                End If
                Dim iValore As enValoreAutorizzazione = CType(If(dr.IsNull("Valore"), enValoreAutorizzazione.Mai, dr("Valore")), enValoreAutorizzazione)
                If dr.IsNull("GUIDOggetto") Then a.Valore = iValore Else a.AddGUID(New Guid(dr("GUIDOggetto").ToString()), iValore)
            Next
            mIsLogged = True
            Return True
        End Function

        ''' <summary>
        ''' Accesso di un utente senza password.
        ''' </summary>
        Public Function Login() As Boolean
            Return Login(String.Empty)
        End Function

#End Region

#Region " Autorizzazioni "

        ''' <summary>
        ''' La concessione dell'utente per un ID della libreria (il valore predefinito della libreria se l'utente non ne ha una).
        ''' </summary>
        Public ReadOnly Property Autorizzazioni(ByVal iID As Integer) As clAutorizzazioneUtente
            Get
                Dim a As clAutorizzazioneUtente = Nothing
                mAutorizzazioni.TryGetValue(iID, a)
                Return a
            End Get
        End Property

        Public Function GetAuthorization(ByVal iAuth As enumAuthorizations) As clAutorizzazioneUtente
            Return Autorizzazioni(CInt(iAuth))
        End Function

        ''' <summary>
        ''' Chiede un'autorizzazione che l'utente non ha: con una concessione condizionata (né Mai né Sempre) la
        ''' conferma con la propria password (RequestCurrentUserAuthorization), altrimenti la concede un altro utente
        ''' (RequestAnotherUserAuthorization). Una risposta Sempre resta nel database, Prossimamente fino all'uscita.
        ''' </summary>
        Public Function GetAuthorizationFromAnotherUser(ByVal iID As Integer, ByVal auth As clAutorizzazioneUtente, ByVal sRichiedente As String) As enAutorizzazioneElevata
            Dim e As New RequestUserAuthorizationEventArgs(If(auth, New clAutorizzazioneUtente(iID, sRichiedente, enValoreAutorizzazione.Mai)))
            Dim own As clAutorizzazioneUtente = Autorizzazioni(iID)
            Dim boPropria As Boolean = own IsNot Nothing AndAlso own.Valore <> enValoreAutorizzazione.Mai AndAlso own.Valore <> enValoreAutorizzazione.Sempre
            If boPropria Then
                RaiseEvent RequestCurrentUserAuthorization(Me, e)
            Else
                RaiseEvent RequestAnotherUserAuthorization(Me, e)
            End If
            If e.Cancel OrElse e.UserFeedBack = enAutorizzazioneElevata.Mai Then Return enAutorizzazioneElevata.NonAutorizzato
            If Not boPropria AndAlso e.UserAuthorizing Is Nothing Then Return enAutorizzazioneElevata.NonAutorizzato
            If e.UserFeedBack = enAutorizzazioneElevata.Prossimamente OrElse e.UserFeedBack = enAutorizzazioneElevata.Sempre Then
                If own Is Nothing Then
                    own = New clAutorizzazioneUtente(iID, e.RequiredAuthorization.DS, enValoreAutorizzazione.Sempre)
                    mAutorizzazioni(iID) = own
                End If
                own.Valore = enValoreAutorizzazione.Sempre
                If e.UserFeedBack = enAutorizzazioneElevata.Sempre Then
                    Esegui("DELETE FROM UtenteAutorizzazione WHERE GUIDP_Utente = @p0 AND ID = @p1 AND GUIDOggetto IS NULL", UserGUID, iID)
                    Esegui("INSERT INTO UtenteAutorizzazione (GUID, GUIDP_Utente, ID, GUIDOggetto, Valore) VALUES (@p0, @p1, @p2, NULL, @p3)",
                           Guid.NewGuid(), UserGUID, iID, CInt(enValoreAutorizzazione.Sempre))
                End If
            End If
            Return If(boPropria, enAutorizzazioneElevata.NecessitaPassword, enAutorizzazioneElevata.Autorizzato)
        End Function

#End Region

#Region " Configurazione "

        Private Function priConfigurazione() As DataTable
            If mConfigurazione Is Nothing Then
                If mRow Is Nothing Then
                    mConfigurazione = New DataTable("UtenteConfigurazione")
                    For Each s As String In New String() {"GUID", "GUIDP_Utente", "ID", "Dato", "Valore"}
                        mConfigurazione.Columns.Add(s, If(s.StartsWith("GUID"), GetType(Guid), If(s = "ID", GetType(Integer), GetType(String))))
                    Next
                Else
                    mConfigurazione = Leggi("SELECT GUID, GUIDP_Utente, ID, Dato, Valore FROM UtenteConfigurazione WHERE GUIDP_Utente = @p0", UserGUID)
                End If
            End If
            Return mConfigurazione
        End Function

        ''' <summary>
        ''' Un valore della configurazione dell'utente per chiave (colonna Dato); "" se manca.
        ''' </summary>
        Public Property Configurazione(ByVal sDato As String) As String
            Get
                Dim rows() As DataRow = priConfigurazione().Select("Dato = '" & sDato.Replace("'", "''") & "'")
                If rows.Length = 0 OrElse rows(0).IsNull("Valore") Then Return String.Empty
                Return rows(0)("Valore").ToString()
            End Get
            Set(ByVal value As String)
                Dim dt As DataTable = priConfigurazione()
                Dim rows() As DataRow = dt.Select("Dato = '" & sDato.Replace("'", "''") & "'")
                If rows.Length > 0 Then
                    rows(0)("Valore") = value
                Else
                    dt.Rows.Add(Guid.NewGuid(), UserGUID, DBNull.Value, sDato, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Le righe della configurazione (GUID, ID, Dato, Valore) che soddisfano il filtro; None vale tutte le righe attuali.
        ''' </summary>
        Public Function EsportaConfigurazione(Optional ByVal sFilter As String = "", Optional ByVal iState As DataViewRowState = DataViewRowState.None) As DataRow()
            If iState = DataViewRowState.None Then iState = DataViewRowState.CurrentRows
            Return priConfigurazione().Select(sFilter, "", iState)
        End Function

        ''' <summary>
        ''' Scrive nel database le righe di configurazione cambiate.
        ''' </summary>
        Friend Sub SalvaConfigurazione()
            If mConfigurazione Is Nothing OrElse mRow Is Nothing Then Return
            For Each dr As DataRow In mConfigurazione.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
                Esegui("DELETE FROM UtenteConfigurazione WHERE GUID = @p0", dr("GUID"))
                Esegui("INSERT INTO UtenteConfigurazione (GUID, GUIDP_Utente, ID, Dato, Valore) VALUES (@p0, @p1, @p2, @p3, @p4)",
                       dr("GUID"), UserGUID, dr("ID"), dr("Dato"), dr("Valore"))
            Next
            mConfigurazione.AcceptChanges()
        End Sub

#End Region

    End Class

End Namespace
