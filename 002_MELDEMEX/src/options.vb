''' <summary>
''' Options dialog that loads connection, transfer, log, administrator and file-listing settings
''' into its controls when it is built, and writes them back only when OK is clicked. A tree on the
''' left picks which of four group boxes, placed on top of one another, is visible. Whenever a
''' password is set, the administrator page hides its email fields behind a password check.
''' GetSettingsFromRegistry and SaveSettingstoRegistry must stay mirror images so that every value
''' round-trips unchanged. The form can also export or mail bookmarks, and can mail or reset the
''' administrator password.
''' </summary>
Public Class options

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()


		'Add any initialization after the InitializeComponent() call
		FillImageList(ImageList1, 3)

		' init must run after InitializeComponent because it works on the controls the designer
		' creates.
		init()

	End Sub

	'Initailze the Display of form
	Private Sub init()
		OptionTree.ExpandAll()
		' Selecting the first child shows the file transfer page, because AfterSelect maps
		' Nodes(0).Nodes(0) to GBFileTransfer.
		OptionTree.SelectedNode = OptionTree.Nodes(0).Nodes(0) 'Fire OptionTree_AfterSelect
		OptionTree.Select()

		' All four group boxes take GBConnectionSettings' position, so switching pages only
		' toggles Visible.
		GBLogSettings.Left = GBConnectionSettings.Left
		GBLogSettings.Top = GBConnectionSettings.Top

		GBAdministratorSettings.Left = GBConnectionSettings.Left
		GBAdministratorSettings.Top = GBConnectionSettings.Top

		GBFileTransfer.Left = GBConnectionSettings.Left
		GBFileTransfer.Top = GBConnectionSettings.Top

		GetSettingsFromRegistry()
	End Sub

	Private Sub GetSettingsFromRegistry()
		UDConnectionTimeOut.Value = CConnectionSettings.ConnectionTimeOut
		UDIdleTimeout.Value = CConnectionSettings.IdleTimeOut
		UDDelayLoginretry.Value = CConnectionSettings.DelayLoginRetry
		UDLoginAttempts.Value = CConnectionSettings.LoginAttempts

		' Any stored action other than Rename or Overwrite selects the Resume button, and saving
		' maps an unchecked pair back to Resume.
		Select Case CConnectionSettings.TrasferAction
			Case CFtpLibrary2.Core.FtpTransferAction.Rename
				RBRename.Checked = True
			Case CFtpLibrary2.Core.FtpTransferAction.Overwrite
				RBOverwrite.Checked = True
			Case Else
				RBResume.Checked = True
		End Select

		txtDownloadLog.Text = CLogSettings.GetLog_Download()
		txtUploadLog.Text = CLogSettings.GetLog_Upload()
		chkDownload.Checked = CLogSettings.GetNoLog4Downlaod()
		chkUpload.Checked = CLogSettings.GetNoLog4Upload()
		Txtemail.Text = CAdministratorSettings.EmailId()
		TxtSmtp.Text = CAdministratorSettings.SmtpServer()
		' NotifyFailures is an integer flag: only 1 ticks the box, any other value reads as off,
		' and saving writes back 1 or 0.
		If CAdministratorSettings.NotifyFailures = 1 Then
			ChkSendMail.Checked = True
		Else
			ChkSendMail.Checked = False
		End If

		If CConnectionSettings.IsKeepAlive = True Then
			ChkKeepAlive.Checked = True
		Else
			ChkKeepAlive.Checked = False
		End If

		NumKeepALive.Value = CConnectionSettings.KeepAliveTime

		ChkShowHidden.Checked = CFileTransferType.ShowHiddenFiles
	End Sub

	Private Sub SaveSettingstoRegistry()
		CConnectionSettings.ConnectionTimeOut = CInt(UDConnectionTimeOut.Value)

		CConnectionSettings.IdleTimeOut = CInt(UDIdleTimeout.Value)

		CConnectionSettings.DelayLoginRetry = CInt(UDDelayLoginretry.Value)

		CConnectionSettings.LoginAttempts = CInt(UDLoginAttempts.Value)

		If RBOverwrite.Checked = True Then
			CConnectionSettings.TrasferAction = CFtpLibrary2.Core.FtpTransferAction.Overwrite
		ElseIf RBRename.Checked = True Then
			CConnectionSettings.TrasferAction = CFtpLibrary2.Core.FtpTransferAction.Rename
		Else
			CConnectionSettings.TrasferAction = CFtpLibrary2.Core.FtpTransferAction.Resume
		End If

		' The two no-log flags are passed as strings, so they arrive as "True" or "False" from
		' Boolean.ToString.
		CLogSettings.SetLogs(txtDownloadLog.Text, txtUploadLog.Text, chkDownload.Checked.ToString(), chkUpload.Checked.ToString())

		CAdministratorSettings.EmailId = Txtemail.Text

		CAdministratorSettings.SmtpServer = TxtSmtp.Text

		If ChkSendMail.Checked = True Then
			CAdministratorSettings.NotifyFailures = 1
		Else
			CAdministratorSettings.NotifyFailures = 0
		End If

		CConnectionSettings.IsKeepAlive = ChkKeepAlive.Checked

		CConnectionSettings.KeepAliveTime = CInt(NumKeepALive.Value)

		CFileTransferType.ShowHiddenFiles = ChkShowHidden.Checked
	End Sub

	Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
		SaveSettingstoRegistry()
	End Sub

	Private Sub BtnDownloadPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDownloadPath.Click
		If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
			txtDownloadLog.Text = SaveFileDialog1.FileName
		End If
	End Sub

	Private Sub BtnTMUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTMUpload.Click
		If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
			txtUploadLog.Text = SaveFileDialog1.FileName
		End If
	End Sub

	Private Sub OptionTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles OptionTree.AfterSelect
		' Pages are matched by node text, so two children with the same text would always show the
		' page of the first matching Case.
		Select Case e.Node.Text
			Case OptionTree.Nodes(0).Nodes(1).Text
				GBConnectionSettings.Visible = True
				GBAdministratorSettings.Visible = False
				GBLogSettings.Visible = False
				GBFileTransfer.Visible = False
			Case OptionTree.Nodes(0).Nodes(2).Text
				' With no administrator password, the email fields show at once; otherwise only
				' the link shows, and LnkAdmin_LinkClicked must validate first. Clearing the
				' password in BtnResetAdmPass_Click therefore unlocks the fields the next time
				' this page is selected.
				If CAdministratorSettings.Password = "" Then
					PnlEmail.Visible = True
					LnkAdmin.Visible = False
				Else
					PnlEmail.Visible = False
					LnkAdmin.Visible = True
				End If
				GBConnectionSettings.Visible = False
				GBAdministratorSettings.Visible = True
				GBLogSettings.Visible = False
				GBFileTransfer.Visible = False
			Case OptionTree.Nodes(0).Nodes(3).Text
				GBConnectionSettings.Visible = False
				GBAdministratorSettings.Visible = False
				GBLogSettings.Visible = True
				GBFileTransfer.Visible = False
			Case OptionTree.Nodes(0).Nodes(0).Text
				GBConnectionSettings.Visible = False
				GBAdministratorSettings.Visible = False
				GBLogSettings.Visible = False
				GBFileTransfer.Visible = True
		End Select
	End Sub

	Private Sub BtnChangeAdminPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangeAdminPassword.Click
		CAdministratorSettings.ChangePassword()
	End Sub

	Private Sub BtnExportBookmarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExportBookmarks.Click
		If SaveFileDialog2.ShowDialog() = DialogResult.OK Then
			CBookmarks.ExportBookmarks(SaveFileDialog2.FileName)
		End If
	End Sub

	Private Sub BtnEmailBookmarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEmailBookmarks.Click
		' The bookmarks go to a fixed file name in the temp folder and are mailed only if the
		' export reports success; the administrator address is both sender and recipient.
		Dim lSPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, "Bookmarks.dat")
		If CBookmarks.ExportBookmarks(lSPath) Then
			Dim mailSender As CMail = New CMail()
			Dim lSMessage As String
			lSMessage = "Please find bookmarks as an attachment to this mail"
			' The status label stays visible for the send and is hidden on both outcomes before
			' the message box.
			lblStatus.Visible = True
			If mailSender.SendMail(CAdministratorSettings.EmailId(), CAdministratorSettings.EmailId(), "CoreFTP Bookmarks", lSMessage, New String() {lSPath}, CAdministratorSettings.SmtpServer()) = True Then
				lblStatus.Visible = False
				MessageBox.Show("email sent successfully", "Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Else
				lblStatus.Visible = False
				MessageBox.Show("Failed to send email.", "Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End If
	End Sub

	Private Sub LnkAdmin_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkAdmin.LinkClicked
		Dim lsMessage As String
		Dim lsTo As String
		Dim iPassword As Integer
		' A result of 1 reveals the email fields, -1 mails the stored password to the
		' administrator address through the configured SMTP server, and any other result changes
		' nothing.
		iPassword = CAdministratorSettings.ValidatePassword()
		If iPassword = 1 Then
			PnlEmail.Visible = True
			LnkAdmin.Visible = False
		ElseIf iPassword = -1 Then
			Dim mailSender As CMail

			mailSender = New CMail() 'For sending mail
			lsMessage = ""
			lsMessage = lsMessage + "Here is the password request from CoreFTP:" + CAdministratorSettings.Password
			lsTo = CAdministratorSettings.EmailId


			lblStatus.Visible = True

			If mailSender.SendMail(lsTo, lsTo, "CoreFTP Password", lsMessage, CAdministratorSettings.SmtpServer()) = True Then
				lblStatus.Visible = False
				MessageBox.Show("email sent successfully", "Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Else
				lblStatus.Visible = False
				MessageBox.Show("Failed to send email.", "Mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End If
	End Sub

	Private Sub OptionTree_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles OptionTree.BeforeCollapse
		' Only collapses made by the user are cancelled, so the tree stays fully expanded as
		' ExpandAll left it.
		If (e.Action = TreeViewAction.Collapse) Then
			e.Cancel = True
		End If
	End Sub

	Private Sub OptionTree_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles OptionTree.BeforeSelect
		' The root node is only a heading; refusing to select it keeps one of the four pages in
		' view.
		If e.Node.Text = OptionTree.Nodes(0).Text Then
			e.Cancel = True
		End If
	End Sub

	Private Sub BtnResetAdmPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnResetAdmPass.Click
		' An empty password makes the administrator page show the email fields without asking for
		' validation.
		CAdministratorSettings.Password = ""
	End Sub
End Class
