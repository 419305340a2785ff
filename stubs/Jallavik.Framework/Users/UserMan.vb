' Stand-in for the maker's framework (Jallavik.Framework.Users.UserMan, frmLogin): the login of a user of
' the database through the login window.
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.Users

    Public Class UserMan

        Private mUtenti As DataTable

        ''' <summary>
        ''' Chiamato per ogni eccezione: Cancel = True la fa ignorare (l'operazione fallisce), altrimenti è rilanciata; senza delegato l'operazione fallisce.
        ''' </summary>
        Public Property ExceptionThrownDelegate() As Action(Of UserMan, CancelEventArgs(Of Exception))
        ''' <summary>
        ''' Chiamato prima di mostrare la finestra di accesso, per prepararla.
        ''' </summary>
        Public Property ShowingLoginFormDelegate() As Action(Of UserMan, EventArgs(Of Form))
        ''' <summary>
        ''' Chiamato dopo l'accesso con l'utente e le sue autorizzazioni: Cancel = True rifiuta l'accesso.
        ''' </summary>
        Public Property UserAuthorizationsLoadedDelegate() As Action(Of UserMan, CancelEventArgs(Of clUtente))

        ''' <summary>
        ''' Il numero dell'ultimo messaggio generato per un errore (0 nessuno); Display lo mostra.
        ''' </summary>
        Public Property LastError() As Integer

        Private Function priEccezione(ByVal ex As Exception) As Boolean
            If BaseApp.Current.EventMan.Generate(ex) Then LastError = 1
            Dim e As New CancelEventArgs(Of Exception)(ex)
            If ExceptionThrownDelegate Is Nothing Then Return False
            ExceptionThrownDelegate.Invoke(Me, e)
            If Not e.Cancel Then Throw New ApplicationException(ex.Message, ex)
            Return False
        End Function

        ''' <summary>
        ''' Verifica che il database degli utenti sia raggiungibile.
        ''' </summary>
        Public Function Init() As Boolean
            LastError = 0
            Try
                Using cn As System.Data.SqlClient.SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Users")
                    cn.Open()
                End Using
                Return True
            Catch ex As Exception
                Return priEccezione(ex)
            End Try
        End Function

        ''' <summary>
        ''' Legge gli utenti che possono accedere (tutti tranne l'utente di sistema).
        ''' </summary>
        Public Function Sync() As Boolean
            Try
                mUtenti = clUtente.Leggi("SELECT * FROM Utente WHERE CI <> @p0 ORDER BY CI", "SYSTEM")
                Return True
            Catch ex As Exception
                Return priEccezione(ex)
            End Try
        End Function

        ''' <summary>
        ''' Mostra la finestra di accesso e rende in oUtente l'utente entrato (password verificata, autorizzazioni caricate).
        ''' </summary>
        Public Function Login(ByRef oUtente As clUtente) As Boolean
            Try
                If mUtenti Is Nothing AndAlso Not Sync() Then Return False
                Using frm As New frmLogin(mUtenti)
                    If ShowingLoginFormDelegate IsNot Nothing Then ShowingLoginFormDelegate.Invoke(Me, New EventArgs(Of Form)(frm))
                    If frm.ShowDialog() <> DialogResult.OK OrElse frm.SelectedRow Is Nothing Then Return False
                    Dim u As New clUtente(frm.SelectedRow)
                    If Not u.Login(frm.Password) Then
                        If BaseApp.Current.EventMan.Generate(9601, u.Campi("CI")) Then LastError = 9601
                        Return False
                    End If
                    Dim e As New CancelEventArgs(Of clUtente)(u)
                    If UserAuthorizationsLoadedDelegate IsNot Nothing Then UserAuthorizationsLoadedDelegate.Invoke(Me, e)
                    If e.Cancel Then Return False
                    oUtente = u
                    Return True
                End Using
            Catch ex As Exception
                Return priEccezione(ex)
            End Try
        End Function

        ''' <summary>
        ''' Scrive nel database la configurazione cambiata dell'utente.
        ''' </summary>
        Public Function SaveUser(ByVal oUtente As clUtente) As Boolean
            Try
                oUtente.SalvaConfigurazione()
                Return True
            Catch ex As Exception
                Return priEccezione(ex)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' La finestra di accesso: l'utente (dall'elenco filtrato) e la sua password.
    ''' </summary>
    Public Class frmLogin
        Inherits Form

        Private mView As DataView
        Private WithEvents comUtente As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 220}
        Private txtPassword As New TextBox With {.UseSystemPasswordChar = True, .Width = 220}

        Public Sub New(ByVal dtUtenti As DataTable)
            mView = New DataView(dtUtenti)
            UI.frmGenericCredentials.Componi(Me, BaseApp.GetString("Accesso"), FormStartPosition.CenterScreen, "Utente", comUtente, "Password", txtPassword)
            comUtente.DisplayMember = "CI"
            comUtente.DataSource = mView
        End Sub

        ''' <summary>
        ''' Nuovo accesso mentre il programma è in uso (cambio utente o autorizzazione di un altro utente).
        ''' </summary>
        Public Property IsReLogin() As Boolean
            Get
                Return Text <> BaseApp.GetString("Accesso")
            End Get
            Set(ByVal value As Boolean)
                Text = BaseApp.GetString(If(value, "Cambia utente", "Accesso"))
            End Set
        End Property

        ''' <summary>
        ''' Filtro sulle righe degli utenti elencati (es. " GUID &lt;&gt; '...' ").
        ''' </summary>
        Public Property Filter() As String
            Get
                Return mView.RowFilter
            End Get
            Set(ByVal value As String)
                mView.RowFilter = value
                ' Mono leaves the box empty when the filter hides the chosen user: the first one left is shown
                If comUtente.SelectedIndex < 0 AndAlso comUtente.Items.Count > 0 Then comUtente.SelectedIndex = 0
            End Set
        End Property

        Public ReadOnly Property SelectedRow() As DataRow
            Get
                If comUtente.SelectedItem Is Nothing Then Return Nothing
                Return DirectCast(comUtente.SelectedItem, DataRowView).Row
            End Get
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return txtPassword.Text
            End Get
        End Property

    End Class

End Namespace
