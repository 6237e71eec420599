' A modal text-entry dialog whose OK button follows the entered text. OK is enabled only for
' non-blank input, and in change-password mode only when the confirmation box matches.
' ShowChangePasswordDialog masks both boxes, shows the confirmation field, then blocks in
' ShowDialog.
Option Strict Off
Option Explicit On 

Imports System.Windows.Forms
Public Class FrmInput
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This handles both boxes, so editing either one re-checks OK.
    ''' </summary>
    Private Sub TxtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtResult.TextChanged, TxtResult1.TextChanged
        If TxtResult.Text.Trim = "" Then
            BtnOK.Enabled = False
        Else
            ' OK starts disabled here. The blank test trims, but the match is exact, so trailing
            ' spaces must agree.
            BtnOK.Enabled = False
            If TxtResult1.Visible Then
                If TxtResult.Text = TxtResult1.Text Then
                    BtnOK.Enabled = True
                End If
            Else
                BtnOK.Enabled = True
            End If
        End If


    End Sub

    Private Sub FrmInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ControlBox = False
        Me.Refresh()
    End Sub
    Private Sub BtnForgotPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnForgotPassword.Click
        ' Cancel sets DialogResult, which closes the modal form; OK leaves it unchanged.
        If MessageBox.Show("Password will be sent to administrator's email id", "Forgot password", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub
    Public Sub ShowChangePasswordDialog(ByVal Title As String, ByVal Message As String)
        Me.Text = Title
        TxtMessage.Text = Message
        TxtResult.PasswordChar = "*"
        TxtResult1.Visible = True
        lConfirmPassword.Visible = True
        TxtResult1.PasswordChar = "*"
        ' ShowDialog's returned result is discarded here.
        Me.ShowDialog()
    End Sub

End Class
