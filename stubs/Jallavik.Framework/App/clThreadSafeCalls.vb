' Stand-in for the maker's framework (Jallavik.Framework.App.clThreadSafeCalls, reached as
' BaseApp.Current.ThreadSafeCalls): calls a method or sets a property by name on the UI thread.
Imports System.Reflection

Namespace Jallavik.Framework.App

    Public Class clThreadSafeCalls

        ''' <summary>
        ''' La finestra principale del programma (genitore della guida).
        ''' </summary>
        Public Shared ReadOnly Property MainForm() As Form
            Get
                If Application.OpenForms.Count = 0 Then Return Nothing
                Return Application.OpenForms(0)
            End Get
        End Property

        ''' <summary>
        ''' Chiama oTarget.sMethod(args) sul thread di ctlSync; boWait attende la fine della chiamata.
        ''' </summary>
        Public Function InvokeSafeMethod2(ByVal boWait As Boolean, ByVal ctlSync As Control, ByVal oTarget As Object, ByVal sMethod As String, ByVal ParamArray args() As Object) As Object
            Dim d As Func(Of Object) = Function() CallByName(oTarget, sMethod, CallType.Method, If(args, New Object() {}))
            If ctlSync Is Nothing OrElse Not ctlSync.InvokeRequired Then Return d()
            If boWait Then Return ctlSync.Invoke(d)
            ctlSync.BeginInvoke(d)
            Return Nothing
        End Function

        ''' <summary>
        ''' Imposta oTarget.sProperty = value sul thread di ctlSync.
        ''' </summary>
        Public Sub SetObjectProperty(ByVal ctlSync As Control, ByVal oTarget As Object, ByVal sProperty As String, ByVal value As Object)
            Dim d As Action = Sub() CallByName(oTarget, sProperty, CallType.Set, value)
            If ctlSync Is Nothing OrElse Not ctlSync.InvokeRequired Then d() Else ctlSync.Invoke(d)
        End Sub

    End Class

End Namespace
