' Stand-in for the licence server of the maker's framework (BaseApp.Current.TasteSpicy, clWasabiGUI,
' clNdujaGUI). No licence server exists here: the product is always a demo, its grace days count down
' from the first start, and no activation is ever accepted.
Imports System.ComponentModel
Imports Jallavik.Framework.App
Imports Jallavik.Framework.AutoUpdater.Core

Namespace Jallavik.Framework.App

    ''' <summary>
    ''' La licenza del prodotto.
    ''' </summary>
    Public MustInherit Class absTasteSpicy

        ''' <summary>
        ''' Giorni di prova dal primo avvio.
        ''' </summary>
        Protected Const GIORNI_PROVA As Integer = 30

        Private mAutoUpdater As absAutoupdater = New clAutoUpdater()

        Public Property ForceAdvice() As Boolean

        ''' <summary>
        ''' Sempre dimostrativa: nessuna licenza è stata attivata.
        ''' </summary>
        Public ReadOnly Property IsDemo() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Il primo avvio, registrato la prima volta che la licenza è letta.
        ''' </summary>
        Protected Overridable Function InizioProva() As Date
            With FrameworkSettings.Default
                Dim dt As Date
                If Not Date.TryParse(.DemoStartTimeStamp, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then
                    dt = Date.Today
                    .DemoStartTimeStamp = dt.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                    .Save()
                End If
                Return dt
            End With
        End Function

        ''' <summary>
        ''' I giorni di prova rimasti, contati dal primo avvio (mai meno di zero né più della prova, qualunque data sia registrata).
        ''' </summary>
        Public ReadOnly Property GracePeriodDays() As Integer
            Get
                Return Math.Min(GIORNI_PROVA, Math.Max(0, GIORNI_PROVA - CInt((Date.Today - InizioProva().Date).TotalDays)))
            End Get
        End Property

        ''' <summary>
        ''' Verifica o attiva la licenza: senza server delle licenze l'attivazione è sempre rifiutata;
        ''' con ForceAdvice l'utente ne è avvisato.
        ''' </summary>
        Public Function CheckActivation() As Boolean
            If ForceAdvice AndAlso BaseApp.Current.EventMan.Generate(9901, GracePeriodDays) Then BaseApp.Current.EventMan.Display()
            Return False
        End Function

        Public ReadOnly Property AutoUpdater() As absAutoupdater
            Get
                Return mAutoUpdater
            End Get
        End Property

    End Class

End Namespace

Namespace Jallavik.Framework.Wasabi

    Public Class RegisterNewProductWasabiCancelEventArgs
        Inherits CancelEventArgs

        Public Property ProductCode() As String

    End Class

    Public Class clWasabiGUI
        Inherits absTasteSpicy

        Public Event RegisterNewProductWasabi(ByVal sender As clWasabiGUI, ByVal e As RegisterNewProductWasabiCancelEventArgs)

        ''' <summary>
        ''' Il codice dell'installazione da registrare.
        ''' </summary>
        Public Property CodiceProdotto() As String

    End Class

End Namespace

Namespace Jallavik.Framework.Nduja

    Public Class clNdujaGUI
        Inherits absTasteSpicy

        Private mConfiguration As New Dictionary(Of String, String)

        Public Property Configuration(ByVal sKey As String) As String
            Get
                Dim s As String = Nothing
                mConfiguration.TryGetValue(sKey, s)
                Return s
            End Get
            Set(ByVal value As String)
                mConfiguration(sKey) = value
            End Set
        End Property

        ''' <summary>
        ''' La prova comincia dal primo avvio o, se è anteriore, da DemoStartTimeStamp della configurazione.
        ''' </summary>
        Protected Overrides Function InizioProva() As Date
            Dim dt As Date = MyBase.InizioProva()
            Dim dtConf As Date
            If Date.TryParse(Configuration("DemoStartTimeStamp"), dtConf) AndAlso dtConf < dt Then dt = dtConf
            Return dt
        End Function

    End Class

End Namespace
