' Stand-in for the docking library's enums, interface and delegate (Jallavik.Framework.UI.Docking).
Namespace Jallavik.Framework.UI.Docking

    ''' <summary>
    ''' Dove sta un contenuto: su un lato del DockPanel (anche AutoHide, qui uguale al lato), flottante o documento MDI.
    ''' </summary>
    Public Enum DockState
        Unknown = 0
        Float = 1
        DockTopAutoHide = 2
        DockLeftAutoHide = 3
        DockBottomAutoHide = 4
        DockRightAutoHide = 5
        Document = 6
        DockTop = 7
        DockLeft = 8
        DockBottom = 9
        DockRight = 10
    End Enum

    <Flags()> _
    Public Enum DockAreas
        Float = 1
        DockLeft = 2
        DockRight = 4
        DockTop = 8
        DockBottom = 16
        Document = 32
    End Enum

    Public Interface IDockContent
        ReadOnly Property DockHandler() As DockContent
    End Interface

    ''' <summary>
    ''' Dalla stringa salvata da SaveAsXml rende il contenuto da ricollocare, o Nothing per saltarlo.
    ''' </summary>
    Public Delegate Function DeserializeDockContent(ByVal persistString As String) As IDockContent

End Namespace
