Imports System.Drawing.SystemIcons
Public Class Key

    Public KeyToConfirm As String
    Private Sub TxtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtResult.TextChanged
        ' Ok stays enabled only while the text equals KeyToConfirm exactly, so KeyToConfirm must be
        ' set before showing.
        If TxtResult.Text <> KeyToConfirm Then
            BtnOk.Enabled = False
        Else
            BtnOk.Enabled = True
        End If
    End Sub

    Private Sub Key_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ControlBox = False
        Me.Refresh()
    End Sub
End Class
