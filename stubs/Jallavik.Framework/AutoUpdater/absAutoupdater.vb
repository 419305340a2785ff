' Stand-in for the maker's updater (Jallavik.Framework.AutoUpdater.Core): there is no update server here,
' so a check always ends with no connection; the local patch folder can be opened and emptied.
Imports System.IO
Imports Jallavik.Framework.App

Namespace Jallavik.Framework.AutoUpdater.Core

    Public Enum enDownloaderState
        UpToDate
        NoConnectionAvailable
        RepeatCheck
        ManifestIsLoaded
        SearchingUpdates
        Downloading
        UpdateNeedRestart
        UpdatesAreInstalled
    End Enum

    Public MustInherit Class absAutoupdater

        Private mState As enDownloaderState = enDownloaderState.UpToDate
        Private mPaused As Boolean
        Private mStateForm As Form
        Private mStateLabel As Label

        Public Event UpdatesAvailableChanged As EventHandler
        Public Event StateChanged As EventHandler

        ''' <summary>
        ''' Ci sono aggiornamenti da scaricare o installare: senza server, mai.
        ''' </summary>
        Public ReadOnly Property UpdatesAvailable() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Avanzamento dello scaricamento in percentuale.
        ''' </summary>
        Public ReadOnly Property Progress() As Single
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property State() As enDownloaderState
            Get
                Return mState
            End Get
        End Property

        Protected Sub SetState(ByVal iState As enDownloaderState)
            mState = iState
            If mStateLabel IsNot Nothing Then mStateLabel.Text = BaseApp.GetString(iState.ToString())
            RaiseEvent StateChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' L'immagine dello stato nella misura richiesta.
        ''' </summary>
        Public Function StateImage(ByVal iSize As Integer) As Image
            Dim ico As Icon = If(mState = enDownloaderState.NoConnectionAvailable, SystemIcons.Warning, SystemIcons.Information)
            Return New Bitmap(ico.ToBitmap(), iSize, iSize)
        End Function

        Public Sub PauseDownload(ByVal boPause As Boolean)
            mPaused = boPause
        End Sub

        ''' <summary>
        ''' Cerca gli aggiornamenti sul server: non ce n'è uno, lo stato finale è NoConnectionAvailable;
        ''' con boInteractive l'utente ne è avvisato.
        ''' </summary>
        Public Sub CheckUpdates(ByVal boInteractive As Boolean)
            SetState(enDownloaderState.SearchingUpdates)
            SetState(enDownloaderState.NoConnectionAvailable)
            If boInteractive AndAlso BaseApp.Current.EventMan.Generate(9902) Then BaseApp.Current.EventMan.Display()
        End Sub

        ''' <summary>
        ''' La cartella locale delle patch scaricate.
        ''' </summary>
        Public ReadOnly Property DefaultLocalFolder() As String
            Get
                Dim s As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Application.ProductName, "Updates")
                Directory.CreateDirectory(s)
                Return s
            End Get
        End Property

        ''' <summary>
        ''' Svuota la cartella delle patch; in caso d'errore genera il messaggio e rende False.
        ''' </summary>
        Public Function DeletePatch() As Boolean
            Try
                Dim di As New DirectoryInfo(DefaultLocalFolder)
                For Each f As FileInfo In di.GetFiles()
                    f.Delete()
                Next
                For Each d As DirectoryInfo In di.GetDirectories()
                    d.Delete(True)
                Next
                Return True
            Catch ex As Exception
                BaseApp.Current.EventMan.Generate(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' La finestra dello stato degli aggiornamenti (BaseApp.MainForm).
        ''' </summary>
        Friend ReadOnly Property StateForm() As Form
            Get
                If mStateForm Is Nothing OrElse mStateForm.IsDisposed Then
                    mStateForm = New Form With {.Text = BaseApp.GetString("Aggiornamenti"), .Size = New Size(320, 100), .FormBorderStyle = FormBorderStyle.FixedToolWindow,
                                                .StartPosition = FormStartPosition.CenterParent, .ShowInTaskbar = False}
                    mStateLabel = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = BaseApp.GetString(mState.ToString())}
                    mStateForm.Controls.Add(mStateLabel)
                    AddHandler mStateForm.FormClosing, Sub(s, e)
                                                            e.Cancel = True
                                                            mStateForm.Hide()
                                                        End Sub
                End If
                Return mStateForm
            End Get
        End Property

    End Class

    Friend Class clAutoUpdater
        Inherits absAutoupdater
    End Class

End Namespace
