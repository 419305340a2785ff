' Stand-in for the maker's framework (Jallavik.Framework.UI.Icons.absIconManager, enIconSize, enIconState):
' the program's icon libraries, one ImageList per size with the same keys in the same order.
Namespace Jallavik.Framework.UI.Icons

    ''' <summary>
    ''' Lato delle icone in pixel; i file usano più nomi per la stessa misura.
    ''' </summary>
    Public Enum enIconSize
        Small = 16
        Small16 = 16
        Small16x16 = 16
        x16 = 16
        Large = 24
        PolaLarge = 24
        XLarge = 32
        Large32 = 32
        Big = 32
        x32 = 32
        XHuge = 48
        X48 = 48
        s48 = 48
    End Enum

    Public Enum enIconState
        Normal = 0
    End Enum

    Public MustInherit Class absIconManager

        Private Shared mCurrent As absIconManager
        Private mLibraries As New Dictionary(Of Integer, ImageList)

        ''' <summary>
        ''' Il gestore delle icone del programma, impostato all'avvio.
        ''' </summary>
        Public Shared Property Current() As absIconManager
            Get
                Return mCurrent
            End Get
            Set(ByVal value As absIconManager)
                mCurrent = value
            End Set
        End Property

        ''' <summary>
        ''' I nomi delle icone della libreria, nell'ordine della libreria.
        ''' </summary>
        Protected MustOverride Function GetResourceNames() As String()

        ''' <summary>
        ''' L'immagine di una risorsa nella misura richiesta (Nothing se non esiste).
        ''' </summary>
        Public MustOverride Function GetSingleResourceImage(ByVal sName As String, ByVal iSize As enIconSize) As Image

        ''' <summary>
        ''' La libreria delle icone di una misura: la stessa istanza a ogni richiesta.
        ''' </summary>
        Public Function Library(ByVal iSize As enIconSize) As ImageList
            SyncLock mLibraries
                Dim il As ImageList = Nothing
                If Not mLibraries.TryGetValue(CInt(iSize), il) Then
                    il = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(CInt(iSize), CInt(iSize))}
                    For Each s As String In GetResourceNames()
                        il.Images.Add(s, GetSingleResourceImage(s, iSize))
                    Next
                    mLibraries(CInt(iSize)) = il
                End If
                Return il
            End SyncLock
        End Function

        ''' <summary>
        ''' L'indice nella libreria dell'icona di una riga, -1 se non ce n'è una.
        ''' </summary>
        Public Overridable Function GetIconIndexFromLibraryForRow(ByVal row As DataRow) As Integer
            Return -1
        End Function

        ''' <summary>
        ''' Compone un'icona: la base, sopra la maschera e lo stato (entrambi facoltativi).
        ''' </summary>
        Public Function DrawCompleteResource(ByVal imgBase As Image, ByVal imgMask As Image, ByVal imgState As Image) As Image
            Dim bmp As New Bitmap(imgBase.Width, imgBase.Height, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.DrawImage(imgBase, 0, 0, imgBase.Width, imgBase.Height)
                If imgMask IsNot Nothing Then g.DrawImage(imgMask, 0, 0, imgBase.Width, imgBase.Height)
                If imgState IsNot Nothing Then g.DrawImage(imgState, 0, 0, imgBase.Width, imgBase.Height)
            End Using
            Return bmp
        End Function

    End Class

End Namespace
