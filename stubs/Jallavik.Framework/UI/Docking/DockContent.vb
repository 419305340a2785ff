' Stand-in for the docking library's DockContent: a form that a DockPanel shows as a tab on one of its
' sides, in its own tool window (Float) or as an MDI child of the DockPanel's form (Document).
Namespace Jallavik.Framework.UI.Docking

    Public Class DockContent
        Inherits Form
        Implements IDockContent

        Private mDockPanel As DockPanel
        Private mDockState As DockState = DockState.Unknown
        Private mUltimoLato As DockState = DockState.DockLeft
        Private mTabText As String
        Friend IsHidden As Boolean

        ''' <summary>
        ''' Alzato a ogni cambio di DockState.
        ''' </summary>
        Public Event DockStateChanged As EventHandler

        Public Property DockAreas As DockAreas = DockAreas.Float Or DockAreas.DockLeft Or DockAreas.DockRight Or DockAreas.DockTop Or DockAreas.DockBottom Or DockAreas.Document
        Public Property ShowHint As DockState = DockState.Unknown
        Public Property HideOnClose As Boolean
        Public Property TabPageContextMenuStrip As ContextMenuStrip

        Public ReadOnly Property DockHandler() As DockContent Implements IDockContent.DockHandler
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Il titolo della linguetta; vuoto vale Text.
        ''' </summary>
        Public Property TabText() As String
            Get
                If String.IsNullOrEmpty(mTabText) Then Return Me.Text
                Return mTabText
            End Get
            Set(ByVal value As String)
                mTabText = value
                If mDockPanel IsNot Nothing Then mDockPanel.AggiornaTitolo(Me)
            End Set
        End Property

        ''' <summary>
        ''' Il DockPanel che ospita il contenuto; Nothing lo stacca (DockState torna Unknown).
        ''' </summary>
        Public Property DockPanel() As DockPanel
            Get
                Return mDockPanel
            End Get
            Set(ByVal value As DockPanel)
                If value Is mDockPanel Then Return
                If mDockPanel IsNot Nothing Then mDockPanel.Rimuovi(Me)
                mDockPanel = value
                If mDockState <> DockState.Unknown Then
                    mDockState = DockState.Unknown
                    RaiseEvent DockStateChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sposta il contenuto. Unknown (lo ShowHint di chi non lo imposta) lo riporta all'ultimo lato occupato.
        ''' </summary>
        Public Property DockState() As DockState
            Get
                Return mDockState
            End Get
            Set(ByVal value As DockState)
                If value = DockState.Unknown Then value = mUltimoLato
                If value = mDockState OrElse mDockPanel Is Nothing Then Return
                If Not mDockPanel.Colloca(Me, value) Then Return
                If value <> DockState.Float AndAlso value <> DockState.Document Then mUltimoLato = value
                mDockState = value
                RaiseEvent DockStateChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Overloads Sub Show(ByVal dockPanel As DockPanel)
            If mDockPanel Is dockPanel AndAlso mDockState <> DockState.Unknown Then
                Me.Activate()
            ElseIf ShowHint <> DockState.Unknown Then
                Show(dockPanel, ShowHint)
            Else
                Show(dockPanel, If((DockAreas And DockAreas.Document) <> 0, DockState.Document, DockState.Float))
            End If
        End Sub

        Public Overloads Sub Show(ByVal dockPanel As DockPanel, ByVal dockState As DockState)
            Me.DockPanel = dockPanel
            IsHidden = False
            Me.DockState = dockState
            Me.Activate()
        End Sub

        ''' <summary>
        ''' Nasconde il contenuto lasciandolo al suo posto; Activate lo rimostra.
        ''' </summary>
        Public Shadows Sub Hide()
            IsHidden = True
            If mDockPanel Is Nothing OrElse mDockState = DockState.Unknown Then
                MyBase.Hide()
            Else
                mDockPanel.Nascondi(Me)
            End If
        End Sub

        ''' <summary>
        ''' Rende visibile il contenuto (anche se nascosto) e lo porta in primo piano fra le linguette.
        ''' </summary>
        Public Shadows Sub Activate()
            IsHidden = False
            If mDockPanel Is Nothing OrElse mDockState = DockState.Unknown Then
                MyBase.Activate()
            Else
                mDockPanel.Mostra(Me)
            End If
        End Sub

        ''' <summary>
        ''' Activated una volta a ogni passaggio davanti: quello che Mono alza dopo il DockPanel (o mai) non si ripete.
        ''' </summary>
        Protected Overrides Sub OnActivated(ByVal e As EventArgs)
            If mDockPanel IsNot Nothing Then
                If mDockPanel.Attivato Is Me Then Return
                mDockPanel.Attivato = Me
            End If
            MyBase.OnActivated(e)
        End Sub

        Friend Sub Attiva()
            OnActivated(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' La stringa con cui SaveAsXml ricorda il contenuto: il nome del tipo, se la finestra non ne dà un'altra.
        ''' </summary>
        Protected Overridable Function GetPersistString() As String
            Return Me.GetType().ToString()
        End Function

        Friend ReadOnly Property PersistString() As String
            Get
                Return GetPersistString()
            End Get
        End Property

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            ' Con HideOnClose la chiusura chiesta dall'utente o da Close() nasconde soltanto.
            If HideOnClose AndAlso (e.CloseReason = CloseReason.UserClosing OrElse e.CloseReason = CloseReason.None) Then
                e.Cancel = True
                Me.Hide()
                Return
            End If
            MyBase.OnFormClosing(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            Me.DockPanel = Nothing
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
