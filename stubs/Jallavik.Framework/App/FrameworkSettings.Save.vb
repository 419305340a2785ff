' Stand-in for the maker's framework: saving the settings (FrameworkSettings) under Mono.
Imports System.Configuration

Namespace Jallavik.Framework.App

    Partial Public NotInheritable Class FrameworkSettings

        ''' <summary>
        ''' Mono saves the settings never set (Server, Database…) as empty values, which the next start
        ''' reads back: each setting is set to its own value before saving.
        ''' </summary>
        Public Overrides Sub Save()
            For Each p As SettingsProperty In Properties
                Me(p.Name) = Me(p.Name)
            Next
            MyBase.Save()
        End Sub

    End Class

End Namespace
