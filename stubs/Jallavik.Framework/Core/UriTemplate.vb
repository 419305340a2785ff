' Stand-in for the maker's framework (Jallavik.Framework.Core.UriTemplate): address patterns with
' {Name} variables, filled from a resolver and read back from an address.
Imports System.Text.RegularExpressions

Namespace Jallavik.Framework.Core.UriTemplate

    Public Interface IResolver
        Function Resolve(ByVal sName As String) As String
    End Interface

    Public Class DictionaryResolver
        Implements IResolver

        Private dicValori As Dictionary(Of String, String)

        Public Sub New(ByVal values As Dictionary(Of String, String))
            dicValori = values
        End Sub

        Public Function Resolve(ByVal sName As String) As String Implements IResolver.Resolve
            Dim s As String = Nothing
            If dicValori.TryGetValue(sName, s) Then Return s
            Return String.Empty
        End Function

    End Class

    Public Class UriTemplate

        ''' <summary>
        ''' Sostituisce ogni {Nome} del modello con il valore del resolver, codificato per l'indirizzo.
        ''' </summary>
        Public Shared Function Expand(ByVal sTemplate As String, ByVal resolver As IResolver) As String
            Return Regex.Replace(sTemplate, "\{(\w+)\}", Function(m As Match) Uri.EscapeDataString(If(resolver.Resolve(m.Groups(1).Value), String.Empty)))
        End Function

    End Class

    Public Class UriPattern

        Private sPattern As String
        Private rePattern As Regex

        Private Sub New(ByVal pattern As String)
            sPattern = pattern
            Dim sRe As String = Regex.Replace(Regex.Escape(pattern).Replace("\{", "{"), "\{(\w+)}", "(?<$1>[^/?&#]*)")
            rePattern = New Regex("^" & sRe & "$", RegexOptions.IgnoreCase)
        End Sub

        Public Shared Function Create(ByVal pattern As String) As UriPattern
            Return New UriPattern(pattern)
        End Function

        ''' <summary>
        ''' Le variabili del modello lette dall'indirizzo; vuoto se l'indirizzo non segue il modello.
        ''' </summary>
        Public Function Parse(ByVal sUrl As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            Dim m As Match = rePattern.Match(sUrl)
            If m.Success Then
                For Each sName As String In rePattern.GetGroupNames
                    If Not IsNumeric(sName) Then d.Add(sName, Uri.UnescapeDataString(m.Groups(sName).Value))
                Next
            End If
            Return d
        End Function

        Public Overrides Function ToString() As String
            Return sPattern
        End Function

    End Class

End Namespace
