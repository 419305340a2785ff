' Stand-in for the maker's framework (Jallavik.Framework.StringRes): the framework's hidden strings.
' The program reads them, so they are declared; their values are not known and stay empty.
Namespace Jallavik.Framework

    Public NotInheritable Class StringRes

        Public Const TEA As String = ""
        Public Const TEZ As String = ""

    End Class

End Namespace
