' A dialog that shows the metadata of an incoming object next to the matching database entry and
' asks the user how to resolve the conflict: skip, overwrite, overwrite-new or create a copy. The
' caller fills the labels through Init, may preset a choice through UserFeedback, and reads
' UserFeedback and SkipWindows back after the dialog closes. The setter and the four radio-button
' handlers write the same backing field. Any handler also enables the OK button.
Imports Jallavik.Framework
Imports Jallavik.Framework.App
Imports Jallavik.DataObjects.Library

Public Class frmImportMessage : Implements IAppWinStyle

    ''' <summary>
    ''' Backing field shared by the UserFeedback setter and the CheckedChanged handlers below.
    ''' </summary>
    Private iUserFeedBack As enUserFeedback

    ''' <summary>
    ''' Aggiorna il radiobutton filtrato
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UserFeedback() As enUserFeedback
        Get
            Return iUserFeedBack
        End Get
        Set(ByVal value As enUserFeedback)

            ' When the value equals the stored choice, no radio button is touched. Presetting the
            ' field's current value therefore leaves the buttons as they already are.
            If value <> iUserFeedBack Then
                iUserFeedBack = value
                Select Case iUserFeedBack
                    Case enUserFeedback.eUserCreateCopy
                        ' Checking a button raises its CheckedChanged handler, which also writes
                        ' iUserFeedBack and enables buOk.
                        opiCreateCopy.Checked = True

                    Case enUserFeedback.eUserOverwrite
                        opiOverwrite.Checked = True

                    Case enUserFeedback.eUserOverwriteNew
                        opiOverwriteNew.Checked = True

                    Case enUserFeedback.eUserSkip
                        opiSkip.Checked = True
                End Select
            End If

        End Set
    End Property

    ''' <summary>
    ''' Read straight from the cheAlways checkbox, with no backing field.
    ''' </summary>
    Public ReadOnly Property SkipWindows() As Boolean
        Get
            Return cheAlways.Checked
        End Get
    End Property

    ''' <summary>
    ''' Specifica gli elementi mostrati nella form
    ''' </summary>
    ''' <param name="dicExt">Dizionario esterno</param>
    ''' <param name="dicDB">Dizionario interno</param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal dicExt As Dictionary(Of String, String), ByVal dicDB As Dictionary(Of String, String))

        ' Any exception, such as a Nothing dictionary, is swallowed. Labels filled before the
        ' failure keep their new text, and the rest keep their old text.
        Try
            ' A missing key shows a placeholder instead of throwing. For example, if dicExt holds
            ' only "Table", the CI label reads "<sconosciuto>" and both date labels read
            ' "<sconosciuta>". "Table" is read only from dicExt.
            If dicExt.ContainsKey("Table") Then
                labExtObjectValue.Text = dicExt.Item("Table")
            Else
                labExtObjectValue.Text = "<sconosciuto>"
            End If
            If dicExt.ContainsKey("CI") Then
                labExtCIValue.Text = dicExt.Item("CI")
            Else
                labExtCIValue.Text = "<sconosciuto>"
            End If
            If dicExt.ContainsKey("dtCreazione") Then
                labExtdtCreazioneValue.Text = dicExt.Item("dtCreazione")
            Else
                labExtdtCreazioneValue.Text = "<sconosciuta>"
            End If
            If dicExt.ContainsKey("dtModifica") Then
                labExtdtModificaValue.Text = dicExt.Item("dtModifica")
            Else
                labExtdtModificaValue.Text = "<sconosciuta>"
            End If

            If dicDB.ContainsKey("CI") Then
                labDBCIValue.Text = dicDB.Item("CI")
            Else
                labDBCIValue.Text = "<sconosciuto>"
            End If
            If dicDB.ContainsKey("dtCreazione") Then
                labDBdtCreazioneValue.Text = dicDB.Item("dtCreazione")
            Else
                labDBdtCreazioneValue.Text = "<sconosciuta>"
            End If
            If dicDB.ContainsKey("dtModifica") Then
                labDBdtModificaValue.Text = dicDB.Item("dtModifica")
            Else
                labDBdtModificaValue.Text = "<sconosciuta>"
            End If

        Catch ex As Exception

        End Try

    End Sub

#Region " Gestione Controllo Form "

    ''' <summary>
    ''' Every option handler follows the same pattern: record the option, then allow confirmation.
    ''' </summary>
    Private Sub opiSkip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opiSkip.CheckedChanged
        iUserFeedBack = enUserFeedback.eUserSkip
        buOk.Enabled = True
    End Sub

    Private Sub opiOverwrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opiOverwrite.CheckedChanged
        iUserFeedBack = enUserFeedback.eUserOverwrite
        buOk.Enabled = True
    End Sub

    Private Sub opiOverwriteNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opiOverwriteNew.CheckedChanged
        iUserFeedBack = enUserFeedback.eUserOverwriteNew
        buOk.Enabled = True
    End Sub

    Private Sub opiCreateCopy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opiCreateCopy.CheckedChanged
        iUserFeedBack = enUserFeedback.eUserCreateCopy
        buOk.Enabled = True
    End Sub

    ''' <summary>
    ''' panTitolo is the single control handed to the framework as the title area.
    ''' </summary>
    Public ReadOnly Property TitleControls() As System.Windows.Forms.Control() Implements Framework.IFWin.TitleControls
        Get
            Return New Control() {panTitolo}
        End Get
    End Property


#End Region

    Public Sub New()
        InitializeComponent()
        ' The style is applied after InitializeComponent, so the controls it styles already exist.
        Jallavik.Framework.App.BaseApp.Current.ApplyStyle(Me)
    End Sub

End Class
