Imports Jallavik.Framework
Imports Jallavik.Framework.UI

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Icone prodotto / pulsanti barra / menu"
    Private Sub buIconeGenera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buIconeGenera.Click

        Dim fileBase As String = String.Empty
        ' fileMask and arg start empty and keep their values across passes, so each dialog
        ' preselects the file chosen on the previous pass.
        Dim fileMask As String = String.Empty
        Dim arg As String = String.Empty

        diaOpen.Filter = "Formato PNG (*.PNG)|*.PNG|Tutti i file (*.*)|*.*"
        ' The save dialog offers the same PNG filter as the open dialog.
        diaSave.Filter = diaOpen.Filter

        ' Each pass composes and saves one icon; the loop repeats until the user answers No.
        Do
            'FASE (1)
            diaOpen.InitialDirectory = "P:\NET\Jallavik Macchine\Analisi\icone\png_format_32bpp_alpha"
            diaOpen.FileName = fileBase
            diaOpen.Title = "(1) - Seleziona l'immagine base"
            ' Cancelling the base picture skips the mask, state and save steps, but the continue
            ' prompt is still shown.
            If diaOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
                'se ha prodotto un risultato...
                fileBase = diaOpen.FileName()

                'carica la base
                Dim immBase As System.Drawing.Image = Image.FromFile(fileBase)

                Dim immMask As System.Drawing.Image
                Dim immArg As System.Drawing.Image

                ' An optional layer that is not chosen reaches DrawCompleteResource as Nothing.
                immMask = Nothing
                immArg = Nothing

                'FASE (2)
                diaOpen.InitialDirectory = "P:\NET\Jallavik Macchine\Analisi\icone\png_overlays_32bpp_alpha"
                diaOpen.Title = "(2) - Seleziona la maschera (opzionale)"
                diaOpen.FileName = fileMask
                If diaOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
                    'carica la maschera
                    fileMask = diaOpen.FileName()
                    immMask = Image.FromFile(fileMask)
                End If

                'FASE (3)
                diaOpen.Title = "(3) - Seleziona l'immagine per lo stato (opzionale)"
                ' InitialDirectory is not reset here, so the state picture dialog opens in the
                ' overlays folder set for phase 2.
                diaOpen.FileName = arg
                If diaOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
                    'carica il secondo argomento della funzione
                    arg = diaOpen.FileName
                    immArg = Image.FromFile(arg)
                End If

                'compila le immagini
                Dim immOUT As Drawing.Image
                ' The base picture is required; the mask and the state picture may each be
                ' Nothing.
                immOUT = Jallavik.Framework.UI.Icons.absIconManager.Current.DrawCompleteResource(immBase, immMask, immArg)
                ' The pictures read are released, so their files are no longer locked and may be
                ' saved over.
                immBase.Dispose()
                If immMask IsNot Nothing Then immMask.Dispose()
                If immArg IsNot Nothing Then immArg.Dispose()

                'salva
                diaSave.InitialDirectory = "P:\NET\Jallavik Macchine\Jallavik Macchine\Jallavik.Macchine.Icons\Resources\ICO\CEM"
                ' The suggested name is "s" followed by the output width, e.g. a 32-pixel icon
                ' gives "s32".
                diaSave.FileName = "s" & immOUT.Width
                diaSave.Title = "(4) - Seleziona dove salvare l'immagine finale"
                If diaSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                    immOUT.Save(diaSave.FileName, Drawing.Imaging.ImageFormat.Png)
                End If
                immOUT.Dispose()
            End If

        Loop While MessageBox.Show("Vuoi continuare?", "Conferma", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes
    End Sub

#End Region

#Region "Prova CustomList"
    Private Class clForm1Prova
        Public DATO1 As String
        Public DATO2 As String

        Public Sub New(ByVal s1 As String, ByVal s2 As String)
            DATO1 = ""
            DATO2 = ""

            DATO1 = s1
            DATO2 = s2
        End Sub
    End Class
#End Region

#Region " Renderer ObjectListView "
    ''' <summary>
    ''' Draws one radio button per cell: checked when the row is selected, hot when the pointer is
    ''' inside the cell rectangle.
    ''' </summary>
    Public Class RadioButtonCellRenderer

        Inherits BrightIdeasSoftware.BaseRenderer

        Public Overrides Sub Render(g As Graphics, r As Rectangle)

            Me.DrawBackground(g, r)
            Dim contains As Boolean = False
            Dim pt As Point = Me.ListView.PointToClient(Control.MousePosition)

            ' Check if the mouse-over row is same one under the cursor...
            contains = r.Contains(pt)

            Dim rbState As System.Windows.Forms.VisualStyles.RadioButtonState
            If Me.IsItemSelected Then

                If contains Then  ' mouse is over the row of the selected button item
                    rbState = System.Windows.Forms.VisualStyles.RadioButtonState.CheckedHot
                Else ' mouse is not over the selected row
                    rbState = System.Windows.Forms.VisualStyles.RadioButtonState.CheckedNormal
                End If

            Else ' Button item not selected, mouse over any row? then display normal state
                If contains Then ' Show that mouse is over it
                    rbState = System.Windows.Forms.VisualStyles.RadioButtonState.UncheckedHot
                Else ' Over nothing, so show the normal state
                    rbState = System.Windows.Forms.VisualStyles.RadioButtonState.UncheckedNormal
                End If

            End If

            ' Now draw the radio button on the list view
            System.Windows.Forms.RadioButtonRenderer.DrawRadioButton(g, r.Location, rbState)

        End Sub
    End Class
#End Region

End Class
