' Collects a remote path plus folder, root-handling and delay options in a modal dialog, and
' normalizes the path before it is accepted. Handlers keep the controls consistent while the user
' edits them: the folder checkbox adds or strips a trailing slash, the choice combo swaps between
' the level spinner and the name box, and the delay checkbox toggles its group. On OK,
' validateform may rewrite the path and throws on bad input. M_Site should be set before showing,
' since it controls and feeds browsing.
Option Strict Off
Option Explicit On

Public Class FrmRemotePath

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub TxtRemote_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtRemote.KeyPress
        ' Blocks typed backslashes so the path uses forward slashes; pasted backslashes are
        ' converted later in validateform.
        If e.KeyChar = "\" Then
            e.Handled = True
        End If
    End Sub

    Private Sub CBIsRemoteFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBIsRemoteFolder.CheckedChanged

        ' Empty or whitespace-only text is left untouched so no lone "/" appears.
        If TxtRemote.Text.Trim().Length = 0 Then Exit Sub
        If CBIsRemoteFolder.Checked Then
            If Not TxtRemote.Text.EndsWith("/") Then
                TxtRemote.Text += "/"
            End If
        Else
            ' Removes every trailing slash, e.g. "/a/b//" becomes "/a/b".
            TxtRemote.Text = TxtRemote.Text.TrimEnd(New Char() {"/"c})
        End If

    End Sub
    Private Sub CmbChoose_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbChoose.SelectedIndexChanged

        ' Index 0 disables both inputs but leaves their visibility as it was.
        If CmbChoose.SelectedIndex = 0 Then
            Cmblevel.Enabled = False
            TxtComment.Enabled = False
        ElseIf CmbChoose.SelectedIndex = 2 Then
            lbl.Text = "Folder name"
            TxtComment.Enabled = True
            Cmblevel.Visible = False
            TxtComment.Visible = True
        ElseIf CmbChoose.SelectedIndex = 1 Then
            lbl.Text = "Level of root folder"
            Cmblevel.Enabled = True
            Cmblevel.Visible = True
            TxtComment.Visible = False
        End If

    End Sub
    Private Sub Chkdelay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkDelay.CheckedChanged
        If ChkDelay.Checked = True Then
            Grpdelay.Enabled = True
        Else
            Grpdelay.Enabled = False
        End If
    End Sub
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Try
            validateform()
            DialogResult = System.Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)

            ' None keeps the modal form open so the user can correct the input after reading the
            ' message.
            DialogResult = System.Windows.Forms.DialogResult.None
        End Try
    End Sub
    Public Sub validateform()

        If (TxtRemote.Text.Length = 0) Then
            TxtRemote.Focus()
            Throw New Exception("Path is not assigned")
        End If
        ' ActionType.Text must parse as an integer, or CInt throws and its message is shown.
        ' Values other than 0, 1 and 2 skip path normalization.
        Select Case CInt(ActionType.Text)
            Case 0, 1
                ' Indexing is safe because an empty path was rejected above.
                If TxtRemote.Text(0) <> "/" Then
                    TxtRemote.Text = "/" + TxtRemote.Text
                End If
                TxtRemote.Text = TxtRemote.Text.Replace("\", "/")

                ' For action 0 the checkbox follows the path: "/a/" checks it. Its CheckedChanged
                ' handler then finds the slash already present.
                If (Not CBIsRemoteFolder.Checked And ActionType.Text = "0") Then
                    CBIsRemoteFolder.Checked = TxtRemote.Text.EndsWith("/")
                End If

                ' Action 1 always ends in a slash, e.g. "docs" becomes "/docs/".
                If (Trim(ActionType.Text).Equals("1") And Not TxtRemote.Text.EndsWith("/")) Then
                    TxtRemote.Text += "/"
                End If
            Case 2
                If TxtRemote.Text(0) <> "/" Then
                    TxtRemote.Text = "/" + TxtRemote.Text
                End If
                TxtRemote.Text = TxtRemote.Text.Replace("\", "/")
                If Not TxtRemote.Text.EndsWith("/") Then
                    TxtRemote.Text += "/"
                End If
                ' Action 2 always treats the path as a folder.
                CBIsRemoteFolder.Checked = True
        End Select

        ' A delay is only valid with a nonzero time.
        If (ChkDelay.Checked = True AndAlso TimeCount.Value = 0) Then
            Throw New Exception("Time Bound is not Set")
        End If
        ' The level and folder-name checks apply only to actions other than 2.
        If CInt(ActionType.Text) <> 2 Then
            If CmbChoose.SelectedIndex = 1 Then
                If Cmblevel.Value < 0 Then
                    Throw New Exception("Level of Root Folder must be Greater Than  or Equal to Zero")
                End If

            ElseIf CmbChoose.SelectedIndex = 2 Then
                If TxtComment.Text.Length = 0 Then
                    Throw New Exception("Folder name should not be Empty")
                ElseIf IsNumeric(TxtComment.Text) Then
                    Throw New Exception("Number Should not be Allowed")
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Marking keys handled stops typing, so these combos accept only list selections.
    ''' </summary>
    Private Sub Cmb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Cmbunits.KeyPress, CmbChoose.KeyPress
        e.Handled = True
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub BtnRemoteSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemoteSelect.Click
        ' The site is passed to the browse form, and the text is replaced only on OK. The form is
        ' disposed in either case.
        Dim FrmBrowse As New FormScheduler
        FrmBrowse.m_Site = M_Site
        If FrmBrowse.ShowDialog = Windows.Forms.DialogResult.OK Then
            TxtRemote.Text = FrmBrowse.LblSelectedPath.Text
        End If
        FrmBrowse.Dispose()

    End Sub

    Private Sub FrmRemotePath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a site there is nothing to browse, so the button is disabled.
        If M_Site = "" Then
            BtnRemoteSelect.Enabled = False
        End If
    End Sub
    Public M_Site As String

End Class
