Imports Jallavik.Framework.App

''' <summary>
''' Bridge che permette di accorere alle funzionalità anche dal modulo DOL, senza doverlo ricompilare
''' </summary>
Public NotInheritable Class Bridge

    Public Shared ReadOnly Property StyleSheet() As String
        Get
            ' The stylesheet string is fetched from the application on every access, not
            ' cached.
            Return [BaseApp].GetString("nduja")
        End Get
    End Property

    Public Shared ReadOnly Property Info() As Drawing.Image
        Get
            ' Shared access lets the other module get the help icon without creating a Bridge.
            Return My.Resources.tbrHelps16
        End Get
    End Property

End Class
