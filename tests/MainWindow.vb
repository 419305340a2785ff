Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Jallavik.Framework.App
Imports Jallavik.Framework.Users
Imports Jallavik.Macchine
Imports Jallavik.Macchine.Core.WinManager

''' <summary>
''' Drives the main window as the program shows it: its controls and private handlers by name, and the
''' modal windows it opens answered by a timer.
''' </summary>
Public Module MainWindow

    Private Const Tutti As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' A new main window, loaded and shown (panels docked, Home open).
    ''' </summary>
    Public Function Open() As mdiMain
        TestApp.Start()
        ' A failed test leaves its window disposed without closing it: each new one starts from a new WinMan,
        ' and the handlers of disposed windows come off the objects that outlive them.
        GetType(WinMan).GetField("mCurrent", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        Dim f As New mdiMain
        Dim stacca As Action = Sub()
                                   For Each o As Object In {WinMan.Current, BaseApp.Current, clUtente.CurrentUser, BaseApp.Current.TasteSpicy, BaseApp.Current.TasteSpicy.AutoUpdater}
                                       priStacca(o, f)
                                   Next
                               End Sub
        stacca()
        AddHandler f.FormClosed, Sub() stacca()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' The program has one main window, the tests several: a closed one takes off the handlers it left
    ''' on the objects that outlive it (as do the disposed ones).
    ''' </summary>
    Private Sub priStacca(ByVal o As Object, ByVal f As mdiMain)
        For Each fi As FieldInfo In o.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim d As [Delegate] = TryCast(fi.GetValue(o), [Delegate])
            If d Is Nothing Then Continue For
            For Each h As [Delegate] In d.GetInvocationList()
                If h.Target Is f OrElse (TypeOf h.Target Is Form AndAlso DirectCast(h.Target, Form).IsDisposed) Then d = [Delegate].Remove(d, h)
            Next
            fi.SetValue(o, d)
        Next
    End Sub

    ''' <summary>
    ''' A control, field or property of the form by name.
    ''' </summary>
    Public Function Item(ByVal f As Object, ByVal sNome As String) As Object
        Dim t As Type = f.GetType
        Do Until t Is Nothing
            Dim p As PropertyInfo = t.GetProperty(sNome, Tutti Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(f, Nothing)
            Dim fi As FieldInfo = t.GetField(sNome, Tutti Or BindingFlags.DeclaredOnly)
            If fi IsNot Nothing Then Return fi.GetValue(f)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(f.GetType.Name, sNome)
    End Function

    ''' <summary>
    ''' Clicks a menu item or button of the form.
    ''' </summary>
    Public Sub Click(ByVal f As Form, ByVal sNome As String)
        Dim o As Object = Item(f, sNome)
        If TypeOf o Is ToolStripItem Then DirectCast(o, ToolStripItem).PerformClick() Else DirectCast(o, Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clicks a cell of the grid with the mouse (column -1: the row's header).
    ''' </summary>
    Public Sub ClickCell(ByVal grd As DataGridView, ByVal iColonna As Integer, ByVal iRiga As Integer)
        Dim r As Rectangle = grd.GetCellDisplayRectangle(iColonna, iRiga, False)
        Invoke(grd, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + 5, 0))
        Invoke(grd, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + 5, 0))
    End Sub

    ''' <summary>
    ''' Calls a (private) method of the form.
    ''' </summary>
    Public Function Invoke(ByVal f As Object, ByVal sNome As String, ByVal ParamArray args() As Object) As Object
        Return f.GetType.GetMethod(sNome, Tutti).Invoke(f, args)
    End Function

    ''' <summary>
    ''' Runs azione while every modal window that opens is handed to risposta (which closes it).
    ''' </summary>
    Public Sub Answering(ByVal risposta As Action(Of Form), ByVal azione As Action)
        Using tmr As New Timer With {.Interval = 150}
            AddHandler tmr.Tick, Sub()
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                         If frm.Modal AndAlso frm.Visible Then risposta(frm)
                                     Next
                                 End Sub
            tmr.Start()
            azione()
        End Using
    End Sub

    Public Sub Sql(ByVal sSQL As String, ByVal ParamArray args() As Object)
        Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Tests"), cmd As New SqlCommand(sSQL, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(ByVal sSQL As String, ByVal ParamArray args() As Object) As Object
        Using cn As SqlConnection = BaseApp.Current.ConnectionMan.MyConnection("Tests"), cmd As New SqlCommand(sSQL, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Once the modal PRO form shows: hands its field txt&lt;sCampo&gt; to azione, then presses OK (or Cancel).
    ''' </summary>
    Public Function Compila(ByVal sCampo As String, ByVal azione As Action(Of Control), ByVal boOk As Boolean) As Timer
        Dim tim As New Timer With {.Interval = 100}
        AddHandler tim.Tick, Sub()
                                 Dim frm As frmPro = Application.OpenForms.OfType(Of frmPro)().FirstOrDefault
                                 If frm Is Nothing OrElse Not frm.Visible Then Return
                                 tim.Stop()
                                 azione(frm.Controls.Find("txt" & sCampo, True)(0))
                                 CType(If(boOk, frm.AcceptButton, frm.CancelButton), Button).PerformClick()
                             End Sub
        tim.Start()
        Return tim
    End Function

    ' ----- A new user (password "pwd") with its grants (pairs ID, Valore), logged in -----
    Public Function Utente(ByVal iRuolo As enRuoliUtente, ByVal ParamArray concessioni() As Integer) As clUtente
        TestApp.Start()
        Dim g As Guid = Guid.NewGuid
        MainWindow.Sql("INSERT INTO Utente (GUID, CI, DS, Password, PasswordNULL, Ruolo, Email) VALUES (@p0, @p1, @p1, @p2, NULL, @p3, NULL)",
                       g, "u" & g.ToString("N").Substring(0, 10), clUtente.HashPassword("pwd"), CInt(iRuolo))
        For i As Integer = 0 To concessioni.Length - 1 Step 2
            MainWindow.Sql("INSERT INTO UtenteAutorizzazione (GUID, GUIDP_Utente, ID, GUIDOggetto, Valore) VALUES (@p0, @p1, @p2, NULL, @p3)",
                           Guid.NewGuid, g, concessioni(i), concessioni(i + 1))
        Next
        Dim dt As New DataTable
        dt.Columns.Add("GUID", GetType(Guid))
        dt.Rows.Add(g)
        Dim u As New clUtente(dt.Rows(0))
        Assert.True(u.Login("pwd"))
        Return u
    End Function

    ' ----- The program's own settings (My.Settings) -----
    Public ReadOnly Property Settings() As Configuration.ApplicationSettingsBase
        Get
            Return CType(GetType(mdiMain).Assembly.GetType("Jallavik.Macchine.My.MySettings").GetProperty("Default").GetValue(Nothing, Nothing), Configuration.ApplicationSettingsBase)
        End Get
    End Property

    ' ----- The main window opened with u as the current user; the administrator comes back after -----
    Public Sub Con(ByVal u As clUtente, ByVal azione As Action(Of mdiMain))
        TestApp.Start()
        If u IsNot Nothing Then clUtente.CurrentUser = u
        ' logged in as the program does: the user's name (CI) in the settings
        Dim sNome As Object = Settings("UtenteDS")
        Settings("UtenteDS") = clUtente.CurrentUser.Campi("CI")
        Try
            Using f As mdiMain = MainWindow.Open()
                Try
                    azione(f)
                Finally
                    ' a search still running asks (207) before its window closes
                    BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Yes
                    f.Close()
                End Try
            End Using
        Finally
            BaseApp.Current.EventMan.AutoReply = clEvent.MsgBoxResult.Ok
            Settings("UtenteDS") = sNome
            clUtente.CurrentUser = New clUtente(Nothing)
            TestApp.Start()
        End Try
    End Sub

    ' ----- A new folder with a program sNome that writes the argument it is handed to the folder's file "arg" -----
    Public Function Registratore(ByVal sNome As String) As String
        Dim sCartella As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sCartella)
        File.WriteAllText(Path.Combine(sCartella, sNome), "#!/bin/sh" & vbLf & "echo ""$1"" > " & sCartella & "/arg" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(sCartella, sNome)).WaitForExit()
        Return sCartella
    End Function

    ' ----- What the program of Registratore was handed (waited for up to 5 seconds) -----
    Public Function Consegnato(ByVal sCartella As String) As String
        Dim sFile As String = Path.Combine(sCartella, "arg")
        For i As Integer = 1 To 50
            If File.Exists(sFile) AndAlso New FileInfo(sFile).Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllText(sFile).Trim
    End Function

End Module
