Imports System.Data.SqlClient
Imports System.IO
Imports Jallavik.Framework.App
Imports Jallavik.Framework.UI.Icons
Imports Jallavik.Framework.Users

' The tests share the application object, the current user and the database: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the application for the tests: BaseApp.Current with the program's locale data, the icon
''' manager, and the seeded administrator (admin/admin) logged in against the SQL Server stand-in that
''' test.sh starts. Messages are answered with AutoReply (Ok unless a test sets another answer).
''' </summary>
Public Module TestApp

    ''' <summary>
    ''' The folder of the program's files in the test output (Resources\Locale...).
    ''' </summary>
    Public ReadOnly Property Folder() As String
        Get
            Return Path.GetDirectoryName(GetType(TestApp).Assembly.Location)
        End Get
    End Property

    ''' <summary>
    ''' Creates BaseApp.Current once and logs the administrator in.
    ''' </summary>
    Public Sub Start()
        If BaseApp.Current Is Nothing Then NewApp()
        If Not clUtente.CurrentUser.IsLogged Then LoginAdmin()
    End Sub

    ''' <summary>
    ''' A new application object (for example after changing BaseApp.Localisation).
    ''' </summary>
    Public Sub NewApp()
        Dim app As New BaseApp(Path.Combine(Folder, "Resources", "Locale"))
        app.EventMan.AutoReply = clEvent.MsgBoxResult.Ok
        If absIconManager.Current Is Nothing Then absIconManager.Current = New Jallavik.Macchine.Icons.clIconManager()
    End Sub

    Private Sub LoginAdmin()
        Dim dt As New DataTable()
        Using da As New SqlDataAdapter("SELECT * FROM Utente WHERE GUID = @GUID", BaseApp.Current.ConnectionMan.MyConnection("Tests"))
            da.SelectCommand.Parameters.AddWithValue("@GUID", BaseApp.Current.GlobalGUID("Admin"))
            da.Fill(dt)
        End Using
        Dim admin As New clUtente(dt.Rows(0))
        If Not admin.Login("admin") Then Throw New InvalidOperationException("admin/admin refused")
        clUtente.CurrentUser = admin
    End Sub

End Module
