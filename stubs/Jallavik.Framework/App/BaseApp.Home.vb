' Stand-in for the maker's framework (Jallavik.Framework.App.BaseApp): the members the home pages need
' until the application object's own file has them.
Namespace Jallavik.Framework.App

    Partial Public Class BaseApp

        Public Property LocaleDataSet() As DataSet = New DataSet

    End Class

End Namespace
