' Stand-in for the maker's framework (Jallavik.Framework.App.BaseApp): the application object.
Namespace Jallavik.Framework.App

    Partial Public Class BaseApp

        Private Shared mCurrent As BaseApp

        ''' <summary>
        ''' L'applicazione in esecuzione: il programma la crea all'avvio.
        ''' </summary>
        Public Shared ReadOnly Property Current() As BaseApp
            Get
                Return mCurrent
            End Get
        End Property

        Private mConnectionMan As ConnectionMan

        Public Sub New()
            mCurrent = Me
            mConnectionMan = New ConnectionMan()
        End Sub

        Public ReadOnly Property ConnectionMan() As ConnectionMan
            Get
                Return mConnectionMan
            End Get
        End Property

        ''' <summary>
        ''' Traduce un testo italiano nella lingua corrente; senza traduzione rende il testo stesso.
        ''' </summary>
        Public Shared Function GetString(ByVal sText As String) As String
            Return sText
        End Function

    End Class

End Namespace
