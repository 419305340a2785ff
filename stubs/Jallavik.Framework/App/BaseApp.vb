' Stand-in for the maker's framework (Jallavik.Framework.App.BaseApp): the application object.
Namespace Jallavik.Framework.App

    Public Class BaseApp

        ''' <summary>
        ''' Traduce un testo italiano nella lingua corrente; senza traduzione rende il testo stesso.
        ''' </summary>
        Public Shared Function GetString(ByVal sText As String) As String
            Return sText
        End Function

    End Class

End Namespace
