' Stand-in for the maker's framework (Jallavik.Framework.UI.Docking): the types WinMan names, declared
' here until the docking stand-in brings them in full.
Namespace Jallavik.Framework.UI.Docking

    Partial Public Class DockPanel
    End Class

    Partial Public Interface IDockContent
    End Interface

End Namespace
