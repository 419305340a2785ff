Imports Jallavik.Framework.UI.Icons

Namespace Icons

    ''' <summary>
    ''' Le icone del programma: ogni nome che le finestre chiedono, nelle misure delle librerie.
    ''' L'immagine di ogni icona è il segnaposto vuoto IconaVuota.
    ''' </summary>
    Public Class clIconManager
        Inherits absIconManager

        ' ----- Nomi delle icone, nell'ordine delle librerie -----
        Private Shared ReadOnly mNomi() As String = {
            "AzZZZ", "PrZZZ", "Ma0ZZZ", "Ma2ZZZ",
            "FTAS1ZZZ", "FTAS2ZZZ", "FTDC2ZZZ", "FTMC2ZZZ", "FTAX2ZZZ0", "FTCK2ZZZ0",
            "CapOPE", "NorTEZZZZ", "NorDIRZZZ", "NorARMZZZ", "NorTECZZZ", "NorLEGZZZ", "NorCKLZZZ",
            "Up000ZZZ", "Up001ZZZ", "Up002ZZZ", "Up003ZZZ", "Up004ZZZ", "Up005ZZZ",
            "PigF001", "PigF002"}

        ' ----- Gruppi di icone per CreateImageList: il nome del gruppo e i prefissi dei suoi nomi -----
        Private Shared ReadOnly mGruppi As New Dictionary(Of String, String()) From {
            {"ArchivioIcona", {"Az", "Pr", "Ma", "FT"}},
            {"NormaTipo", {"Nor"}},
            {"UtentePrivilegio", {"Up"}}}

        Protected Overrides Function GetResourceNames() As String()
            Return mNomi
        End Function

        Public Overrides Function GetSingleResourceImage(ByVal sName As String, ByVal iSize As enIconSize) As Image
            If Array.IndexOf(mNomi, sName) < 0 Then Return Nothing
            Dim img As Image = DirectCast(My.Resources.ResourceManager.GetObject("IconaVuota"), Image)
            Return New Bitmap(img, CInt(iSize), CInt(iSize))
        End Function

        ''' <summary>
        ''' L'indice nella libreria dell'icona del tipo di una norma (Nor + Tipo + ZZZ), -1 se manca.
        ''' </summary>
        Public Overrides Function GetIconIndexFromLibraryForRow(ByVal row As DataRow) As Integer
            If Not row.Table.Columns.Contains("Tipo") OrElse row.IsNull("Tipo") Then Return -1
            Return Library(enIconSize.Small).Images.IndexOfKey("Nor" & row("Tipo").ToString() & "ZZZ")
        End Function

        ''' <summary>
        ''' Una lista delle icone di un gruppo (ArchivioIcona, NormaTipo, UtentePrivilegio) nella misura data, con i nomi come chiavi.
        ''' </summary>
        Public Function CreateImageList(ByVal sGruppo As String, ByVal iState As enIconState, ByVal iSize As enIconSize, ByVal boAlpha As Boolean) As ImageList
            Dim il As New ImageList With {.ImageSize = New Size(CInt(iSize), CInt(iSize)),
                                          .ColorDepth = If(boAlpha, ColorDepth.Depth32Bit, ColorDepth.Depth24Bit)}
            Dim prefissi() As String = Nothing
            If mGruppi.TryGetValue(sGruppo, prefissi) Then
                For Each s As String In mNomi
                    If Array.Exists(prefissi, Function(p) s.StartsWith(p)) Then il.Images.Add(s, GetSingleResourceImage(s, iSize))
                Next
            End If
            Return il
        End Function

    End Class

End Namespace
