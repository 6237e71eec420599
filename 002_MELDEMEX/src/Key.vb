Imports System.Drawing.SystemIcons
Public Class Key

    Public key1 As String
    Private Sub TxtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtResult.TextChanged
        ' Ok stays enabled only while the text equals key1 exactly, so key1 must be set before
        ' showing.
        If TxtResult.Text <> key1 Then
            BtnOk.Enabled = False
        Else
            BtnOk.Enabled = True
        End If
    End Sub

    Private Sub FrmInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ControlBox = False
        Me.Refresh()
    End Sub
End Class
