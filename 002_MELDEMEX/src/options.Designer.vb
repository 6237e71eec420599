Partial Class options
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents BtnOk As System.Windows.Forms.Button
	Friend WithEvents BtnCancel As System.Windows.Forms.Button
	Friend WithEvents LblSeconds1 As System.Windows.Forms.Label
	Friend WithEvents LblSec2 As System.Windows.Forms.Label
	Friend WithEvents LblSec3 As System.Windows.Forms.Label
	Friend WithEvents lUploadLog As System.Windows.Forms.Label
	Friend WithEvents txtUploadLog As System.Windows.Forms.TextBox
	Friend WithEvents lDownloadLog As System.Windows.Forms.Label
	Friend WithEvents txtDownloadLog As System.Windows.Forms.TextBox
	Friend WithEvents BtnDownloadPath As System.Windows.Forms.Button
	Friend WithEvents BtnTMUpload As System.Windows.Forms.Button
	Friend WithEvents chkDownload As System.Windows.Forms.CheckBox
	Friend WithEvents chkUpload As System.Windows.Forms.CheckBox
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents ChkSendMail As System.Windows.Forms.CheckBox
	Friend WithEvents Txtemail As System.Windows.Forms.TextBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents TxtSmtp As System.Windows.Forms.TextBox
	Friend WithEvents BtnEmailBookmarks As System.Windows.Forms.Button
	Friend WithEvents BtnExportBookmarks As System.Windows.Forms.Button
	Friend WithEvents UDLoginAttempts As System.Windows.Forms.NumericUpDown
	Friend WithEvents UDDelayLoginretry As System.Windows.Forms.NumericUpDown
	Friend WithEvents UDIdleTimeout As System.Windows.Forms.NumericUpDown
	Friend WithEvents UDConnectionTimeOut As System.Windows.Forms.NumericUpDown
	Friend WithEvents BtnChangeAdminPassword As System.Windows.Forms.Button
	Friend WithEvents SaveFileDialog2 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents lblStatus As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents RBOverwrite As System.Windows.Forms.RadioButton
	Friend WithEvents RBResume As System.Windows.Forms.RadioButton
	Friend WithEvents RBRename As System.Windows.Forms.RadioButton
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents GBConnectionSettings As System.Windows.Forms.GroupBox
	Friend WithEvents GBAdministratorSettings As System.Windows.Forms.GroupBox
	Friend WithEvents GBLogSettings As System.Windows.Forms.GroupBox
	Friend WithEvents OptionTree As System.Windows.Forms.TreeView
	Friend WithEvents LnkAdmin As System.Windows.Forms.LinkLabel
	Friend WithEvents GBFileTransfer As System.Windows.Forms.GroupBox
	Friend WithEvents ChkShowHidden As System.Windows.Forms.CheckBox
	Friend WithEvents PnlEmail As System.Windows.Forms.Panel
	Friend WithEvents BtnResetAdmPass As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents NumKeepALive As System.Windows.Forms.NumericUpDown
	Friend WithEvents ChkKeepAlive As System.Windows.Forms.CheckBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(options))
		Me.RBRename = New System.Windows.Forms.RadioButton
		Me.RBResume = New System.Windows.Forms.RadioButton
		Me.RBOverwrite = New System.Windows.Forms.RadioButton
		Me.Label1 = New System.Windows.Forms.Label
		Me.LblSec3 = New System.Windows.Forms.Label
		Me.LblSec2 = New System.Windows.Forms.Label
		Me.LblSeconds1 = New System.Windows.Forms.Label
		Me.UDLoginAttempts = New System.Windows.Forms.NumericUpDown
		Me.UDDelayLoginretry = New System.Windows.Forms.NumericUpDown
		Me.UDIdleTimeout = New System.Windows.Forms.NumericUpDown
		Me.UDConnectionTimeOut = New System.Windows.Forms.NumericUpDown
		Me.lblStatus = New System.Windows.Forms.Label
		Me.BtnChangeAdminPassword = New System.Windows.Forms.Button
		Me.BtnExportBookmarks = New System.Windows.Forms.Button
		Me.BtnEmailBookmarks = New System.Windows.Forms.Button
		Me.TxtSmtp = New System.Windows.Forms.TextBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.Txtemail = New System.Windows.Forms.TextBox
		Me.ChkSendMail = New System.Windows.Forms.CheckBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.chkUpload = New System.Windows.Forms.CheckBox
		Me.chkDownload = New System.Windows.Forms.CheckBox
		Me.lUploadLog = New System.Windows.Forms.Label
		Me.txtUploadLog = New System.Windows.Forms.TextBox
		Me.lDownloadLog = New System.Windows.Forms.Label
		Me.txtDownloadLog = New System.Windows.Forms.TextBox
		Me.BtnDownloadPath = New System.Windows.Forms.Button
		Me.BtnTMUpload = New System.Windows.Forms.Button
		Me.BtnOk = New System.Windows.Forms.Button
		Me.BtnCancel = New System.Windows.Forms.Button
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
		Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog
		Me.OptionTree = New System.Windows.Forms.TreeView
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.GBConnectionSettings = New System.Windows.Forms.GroupBox
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.NumKeepALive = New System.Windows.Forms.NumericUpDown
		Me.ChkKeepAlive = New System.Windows.Forms.CheckBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.GBAdministratorSettings = New System.Windows.Forms.GroupBox
		Me.PnlEmail = New System.Windows.Forms.Panel
		Me.BtnResetAdmPass = New System.Windows.Forms.Button
		Me.LnkAdmin = New System.Windows.Forms.LinkLabel
		Me.GBLogSettings = New System.Windows.Forms.GroupBox
		Me.GBFileTransfer = New System.Windows.Forms.GroupBox
		Me.ChkShowHidden = New System.Windows.Forms.CheckBox
		CType(Me.UDLoginAttempts, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.UDDelayLoginretry, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.UDIdleTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.UDConnectionTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GBConnectionSettings.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.NumKeepALive, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GBAdministratorSettings.SuspendLayout()
		Me.PnlEmail.SuspendLayout()
		Me.GBLogSettings.SuspendLayout()
		Me.GBFileTransfer.SuspendLayout()
		Me.SuspendLayout()
		'
		'RBRename
		'
		Me.RBRename.Location = New System.Drawing.Point(32, 142)
		Me.RBRename.Name = "RBRename"
		Me.RBRename.Size = New System.Drawing.Size(104, 16)
		Me.RBRename.TabIndex = 3
		Me.RBRename.Text = "Rename"
		'
		'RBResume
		'
		Me.RBResume.Location = New System.Drawing.Point(32, 94)
		Me.RBResume.Name = "RBResume"
		Me.RBResume.Size = New System.Drawing.Size(104, 16)
		Me.RBResume.TabIndex = 1
		Me.RBResume.Text = "Resume"
		'
		'RBOverwrite
		'
		Me.RBOverwrite.Location = New System.Drawing.Point(32, 118)
		Me.RBOverwrite.Name = "RBOverwrite"
		Me.RBOverwrite.Size = New System.Drawing.Size(104, 16)
		Me.RBOverwrite.TabIndex = 2
		Me.RBOverwrite.Text = "Overwrite"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(32, 54)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(318, 32)
		Me.Label1.TabIndex = 11
		Me.Label1.Text = "If the target file of a transfer already exists, you can specify a default actio" & _
			"n."
		'
		'LblSec3
		'
		Me.LblSec3.AutoSize = True
		Me.LblSec3.Location = New System.Drawing.Point(304, 24)
		Me.LblSec3.Name = "LblSec3"
		Me.LblSec3.Size = New System.Drawing.Size(46, 16)
		Me.LblSec3.TabIndex = 8
		Me.LblSec3.Text = "seconds"
		'
		'LblSec2
		'
		Me.LblSec2.AutoSize = True
		Me.LblSec2.Location = New System.Drawing.Point(176, 76)
		Me.LblSec2.Name = "LblSec2"
		Me.LblSec2.Size = New System.Drawing.Size(140, 16)
		Me.LblSec2.TabIndex = 5
		Me.LblSec2.Text = "Seconds after the transfers"
		'
		'LblSeconds1
		'
		Me.LblSeconds1.AutoSize = True
		Me.LblSeconds1.Location = New System.Drawing.Point(220, 24)
		Me.LblSeconds1.Name = "LblSeconds1"
		Me.LblSeconds1.Size = New System.Drawing.Size(113, 16)
		Me.LblSeconds1.TabIndex = 2
		Me.LblSeconds1.Text = "Seconds assume that"
		'
		'UDLoginAttempts
		'
		Me.UDLoginAttempts.Location = New System.Drawing.Point(221, 45)
		Me.UDLoginAttempts.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
		Me.UDLoginAttempts.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.UDLoginAttempts.Name = "UDLoginAttempts"
		Me.UDLoginAttempts.ReadOnly = True
		Me.UDLoginAttempts.Size = New System.Drawing.Size(40, 20)
		Me.UDLoginAttempts.TabIndex = 10
		Me.UDLoginAttempts.Value = New Decimal(New Integer() {5, 0, 0, 0})
		'
		'UDDelayLoginretry
		'
		Me.UDDelayLoginretry.Location = New System.Drawing.Point(265, 21)
		Me.UDDelayLoginretry.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
		Me.UDDelayLoginretry.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.UDDelayLoginretry.Name = "UDDelayLoginretry"
		Me.UDDelayLoginretry.ReadOnly = True
		Me.UDDelayLoginretry.Size = New System.Drawing.Size(40, 20)
		Me.UDDelayLoginretry.TabIndex = 7
		Me.UDDelayLoginretry.Value = New Decimal(New Integer() {5, 0, 0, 0})
		'
		'UDIdleTimeout
		'
		Me.UDIdleTimeout.Location = New System.Drawing.Point(133, 73)
		Me.UDIdleTimeout.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
		Me.UDIdleTimeout.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.UDIdleTimeout.Name = "UDIdleTimeout"
		Me.UDIdleTimeout.ReadOnly = True
		Me.UDIdleTimeout.Size = New System.Drawing.Size(39, 20)
		Me.UDIdleTimeout.TabIndex = 4
		Me.UDIdleTimeout.Value = New Decimal(New Integer() {5, 0, 0, 0})
		'
		'UDConnectionTimeOut
		'
		Me.UDConnectionTimeOut.Location = New System.Drawing.Point(175, 21)
		Me.UDConnectionTimeOut.Maximum = New Decimal(New Integer() {900, 0, 0, 0})
		Me.UDConnectionTimeOut.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.UDConnectionTimeOut.Name = "UDConnectionTimeOut"
		Me.UDConnectionTimeOut.ReadOnly = True
		Me.UDConnectionTimeOut.Size = New System.Drawing.Size(39, 20)
		Me.UDConnectionTimeOut.TabIndex = 1
		Me.UDConnectionTimeOut.Value = New Decimal(New Integer() {20, 0, 0, 0})
		'
		'lblStatus
		'
		Me.lblStatus.AutoSize = True
		Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.lblStatus.Location = New System.Drawing.Point(16, 256)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(97, 18)
		Me.lblStatus.TabIndex = 2
		Me.lblStatus.Text = "Sending mail ..."
		Me.lblStatus.Visible = False
		'
		'BtnChangeAdminPassword
		'
		Me.BtnChangeAdminPassword.Location = New System.Drawing.Point(183, 131)
		Me.BtnChangeAdminPassword.Name = "BtnChangeAdminPassword"
		Me.BtnChangeAdminPassword.Size = New System.Drawing.Size(144, 23)
		Me.BtnChangeAdminPassword.TabIndex = 8
		Me.BtnChangeAdminPassword.Text = "Change  Password"
		'
		'BtnExportBookmarks
		'
		Me.BtnExportBookmarks.Location = New System.Drawing.Point(8, 99)
		Me.BtnExportBookmarks.Name = "BtnExportBookmarks"
		Me.BtnExportBookmarks.Size = New System.Drawing.Size(137, 23)
		Me.BtnExportBookmarks.TabIndex = 5
		Me.BtnExportBookmarks.Text = "Export bookmarks"
		'
		'BtnEmailBookmarks
		'
		Me.BtnEmailBookmarks.Location = New System.Drawing.Point(182, 99)
		Me.BtnEmailBookmarks.Name = "BtnEmailBookmarks"
		Me.BtnEmailBookmarks.Size = New System.Drawing.Size(145, 23)
		Me.BtnEmailBookmarks.TabIndex = 6
		Me.BtnEmailBookmarks.Text = "e-mail bookmarks"
		'
		'TxtSmtp
		'
		Me.TxtSmtp.Location = New System.Drawing.Point(8, 52)
		Me.TxtSmtp.Name = "TxtSmtp"
		Me.TxtSmtp.Size = New System.Drawing.Size(320, 20)
		Me.TxtSmtp.TabIndex = 3
		Me.TxtSmtp.Text = ""
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(7, 33)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(157, 16)
		Me.Label9.TabIndex = 2
		Me.Label9.Text = "Outgoing mail server (SMTP) :"
		'
		'Txtemail
		'
		Me.Txtemail.Location = New System.Drawing.Point(120, 13)
		Me.Txtemail.Name = "Txtemail"
		Me.Txtemail.Size = New System.Drawing.Size(207, 20)
		Me.Txtemail.TabIndex = 1
		Me.Txtemail.Text = ""
		'
		'ChkSendMail
		'
		Me.ChkSendMail.Location = New System.Drawing.Point(8, 76)
		Me.ChkSendMail.Name = "ChkSendMail"
		Me.ChkSendMail.Size = New System.Drawing.Size(216, 16)
		Me.ChkSendMail.TabIndex = 4
		Me.ChkSendMail.Text = "Notify transfer failures through e-mail"
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(8, 11)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(104, 16)
		Me.Label7.TabIndex = 0
		Me.Label7.Text = "Email ID :"
		'
		'chkUpload
		'
		Me.chkUpload.Location = New System.Drawing.Point(24, 48)
		Me.chkUpload.Name = "chkUpload"
		Me.chkUpload.Size = New System.Drawing.Size(184, 24)
		Me.chkUpload.TabIndex = 1
		Me.chkUpload.Text = "Do not record uploads to log"
		'
		'chkDownload
		'
		Me.chkDownload.Location = New System.Drawing.Point(24, 24)
		Me.chkDownload.Name = "chkDownload"
		Me.chkDownload.Size = New System.Drawing.Size(184, 24)
		Me.chkDownload.TabIndex = 0
		Me.chkDownload.Text = "Do not record downloads to log"
		'
		'lUploadLog
		'
		Me.lUploadLog.AutoSize = True
		Me.lUploadLog.Location = New System.Drawing.Point(24, 123)
		Me.lUploadLog.Name = "lUploadLog"
		Me.lUploadLog.Size = New System.Drawing.Size(90, 16)
		Me.lUploadLog.TabIndex = 5
		Me.lUploadLog.Text = "Upload log path :"
		'
		'txtUploadLog
		'
		Me.txtUploadLog.Location = New System.Drawing.Point(24, 139)
		Me.txtUploadLog.Name = "txtUploadLog"
		Me.txtUploadLog.ReadOnly = True
		Me.txtUploadLog.Size = New System.Drawing.Size(296, 20)
		Me.txtUploadLog.TabIndex = 6
		Me.txtUploadLog.Text = ""
		'
		'BtnTMUpload
		'
		Me.BtnTMUpload.Location = New System.Drawing.Point(324, 138)
		Me.BtnTMUpload.Name = "BtnTMUpload"
		Me.BtnTMUpload.Size = New System.Drawing.Size(28, 22)
		Me.BtnTMUpload.TabIndex = 7
		Me.BtnTMUpload.Text = "..."
		'
		'lDownloadLog
		'
		Me.lDownloadLog.AutoSize = True
		Me.lDownloadLog.Location = New System.Drawing.Point(24, 78)
		Me.lDownloadLog.Name = "lDownloadLog"
		Me.lDownloadLog.Size = New System.Drawing.Size(104, 16)
		Me.lDownloadLog.TabIndex = 2
		Me.lDownloadLog.Text = "Download log path :"
		'
		'txtDownloadLog
		'
		Me.txtDownloadLog.Location = New System.Drawing.Point(24, 94)
		Me.txtDownloadLog.Name = "txtDownloadLog"
		Me.txtDownloadLog.ReadOnly = True
		Me.txtDownloadLog.Size = New System.Drawing.Size(296, 20)
		Me.txtDownloadLog.TabIndex = 3
		Me.txtDownloadLog.Text = ""
		'
		'BtnDownloadPath
		'
		Me.BtnDownloadPath.Location = New System.Drawing.Point(324, 93)
		Me.BtnDownloadPath.Name = "BtnDownloadPath"
		Me.BtnDownloadPath.Size = New System.Drawing.Size(28, 22)
		Me.BtnDownloadPath.TabIndex = 4
		Me.BtnDownloadPath.Text = "..."
		'
		'BtnOk
		'
		Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.BtnOk.Location = New System.Drawing.Point(445, 326)
		Me.BtnOk.Name = "BtnOk"
		Me.BtnOk.Size = New System.Drawing.Size(56, 27)
		Me.BtnOk.TabIndex = 1
		Me.BtnOk.Text = "Ok"
		'
		'BtnCancel
		'
		Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.BtnCancel.Location = New System.Drawing.Point(507, 326)
		Me.BtnCancel.Name = "BtnCancel"
		Me.BtnCancel.Size = New System.Drawing.Size(56, 27)
		Me.BtnCancel.TabIndex = 2
		Me.BtnCancel.Text = "Cancel"
		'
		'SaveFileDialog1
		'
		Me.SaveFileDialog1.DefaultExt = "txt"
		Me.SaveFileDialog1.Filter = "Log files|*.log"
		Me.SaveFileDialog1.OverwritePrompt = False
		Me.SaveFileDialog1.RestoreDirectory = True
		'
		'SaveFileDialog2
		'
		Me.SaveFileDialog2.DefaultExt = "dat"
		Me.SaveFileDialog2.Filter = "Bookmark files|*.dat"
		Me.SaveFileDialog2.RestoreDirectory = True
		Me.SaveFileDialog2.Title = "Bookmark files"
		'
		'OptionTree
		'
		Me.OptionTree.ImageList = Me.ImageList1
		Me.OptionTree.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.OptionTree.Location = New System.Drawing.Point(5, 9)
		Me.OptionTree.Name = "OptionTree"
		Me.OptionTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Options", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("General", 1, 2), New System.Windows.Forms.TreeNode("Connection", 1, 2), New System.Windows.Forms.TreeNode("Administrator", 1, 2), New System.Windows.Forms.TreeNode("Logs", 1, 2)})})
		Me.OptionTree.Size = New System.Drawing.Size(187, 311)
		Me.OptionTree.TabIndex = 3
		'
		'ImageList1
		'
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'GBConnectionSettings
		'
		Me.GBConnectionSettings.Controls.Add(Me.GroupBox3)
		Me.GBConnectionSettings.Controls.Add(Me.GroupBox2)
		Me.GBConnectionSettings.Controls.Add(Me.GroupBox1)
		Me.GBConnectionSettings.Location = New System.Drawing.Point(195, 5)
		Me.GBConnectionSettings.Name = "GBConnectionSettings"
		Me.GBConnectionSettings.Size = New System.Drawing.Size(368, 315)
		Me.GBConnectionSettings.TabIndex = 4
		Me.GBConnectionSettings.TabStop = False
		Me.GBConnectionSettings.Text = "Connection Settings"
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.UDLoginAttempts)
		Me.GroupBox3.Controls.Add(Me.Label13)
		Me.GroupBox3.Controls.Add(Me.UDDelayLoginretry)
		Me.GroupBox3.Controls.Add(Me.Label12)
		Me.GroupBox3.Controls.Add(Me.Label10)
		Me.GroupBox3.Controls.Add(Me.LblSec3)
		Me.GroupBox3.Location = New System.Drawing.Point(8, 226)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(352, 78)
		Me.GroupBox3.TabIndex = 13
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Retry Settings"
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.Location = New System.Drawing.Point(264, 48)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(31, 16)
		Me.Label13.TabIndex = 11
		Me.Label13.Text = "times"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Location = New System.Drawing.Point(9, 48)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(220, 16)
		Me.Label12.TabIndex = 9
		Me.Label12.Text = "between login attempts and try again up to "
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Location = New System.Drawing.Point(7, 24)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(266, 16)
		Me.Label10.TabIndex = 0
		Me.Label10.Text = "When disconnected from server during transfer, wait"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.LblSec2)
		Me.GroupBox2.Controls.Add(Me.UDIdleTimeout)
		Me.GroupBox2.Controls.Add(Me.Label11)
		Me.GroupBox2.Controls.Add(Me.UDConnectionTimeOut)
		Me.GroupBox2.Controls.Add(Me.Label8)
		Me.GroupBox2.Controls.Add(Me.Label5)
		Me.GroupBox2.Controls.Add(Me.LblSeconds1)
		Me.GroupBox2.Location = New System.Drawing.Point(8, 111)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(352, 107)
		Me.GroupBox2.TabIndex = 12
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Timeout Detection"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Location = New System.Drawing.Point(8, 76)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(127, 16)
		Me.Label11.TabIndex = 4
		Me.Label11.Text = "Keep the threads idle for"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(8, 43)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(210, 16)
		Me.Label8.TabIndex = 3
		Me.Label8.Text = "the connection timed out and disconnect."
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(8, 24)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(171, 16)
		Me.Label5.TabIndex = 0
		Me.Label5.Text = "If zero bytes are transfered within"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.NumKeepALive)
		Me.GroupBox1.Controls.Add(Me.ChkKeepAlive)
		Me.GroupBox1.Controls.Add(Me.Label6)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Location = New System.Drawing.Point(7, 19)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(353, 89)
		Me.GroupBox1.TabIndex = 11
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Keep Alive Settings"
		'
		'NumKeepALive
		'
		Me.NumKeepALive.Location = New System.Drawing.Point(113, 59)
		Me.NumKeepALive.Maximum = New Decimal(New Integer() {900, 0, 0, 0})
		Me.NumKeepALive.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.NumKeepALive.Name = "NumKeepALive"
		Me.NumKeepALive.ReadOnly = True
		Me.NumKeepALive.Size = New System.Drawing.Size(39, 20)
		Me.NumKeepALive.TabIndex = 7
		Me.NumKeepALive.Value = New Decimal(New Integer() {15, 0, 0, 0})
		'
		'ChkKeepAlive
		'
		Me.ChkKeepAlive.Location = New System.Drawing.Point(8, 21)
		Me.ChkKeepAlive.Name = "ChkKeepAlive"
		Me.ChkKeepAlive.Size = New System.Drawing.Size(184, 16)
		Me.ChkKeepAlive.TabIndex = 6
		Me.ChkKeepAlive.Text = "Enable the Keep Alive System"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(153, 62)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(48, 16)
		Me.Label6.TabIndex = 5
		Me.Label6.Text = "Seconds"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(10, 62)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(98, 16)
		Me.Label4.TabIndex = 1
		Me.Label4.Text = " ""TYPE I"" for every"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(10, 43)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(315, 16)
		Me.Label3.TabIndex = 0
		Me.Label3.Text = "Send Keep Alive commands like ""PWD"", ""REST 0"", ""TYPE A"","
		'
		'GBAdministratorSettings
		'
		Me.GBAdministratorSettings.Controls.Add(Me.PnlEmail)
		Me.GBAdministratorSettings.Controls.Add(Me.lblStatus)
		Me.GBAdministratorSettings.Controls.Add(Me.LnkAdmin)
		Me.GBAdministratorSettings.Location = New System.Drawing.Point(608, 120)
		Me.GBAdministratorSettings.Name = "GBAdministratorSettings"
		Me.GBAdministratorSettings.Size = New System.Drawing.Size(368, 308)
		Me.GBAdministratorSettings.TabIndex = 5
		Me.GBAdministratorSettings.TabStop = False
		Me.GBAdministratorSettings.Text = "Administrator Settings"
		'
		'PnlEmail
		'
		Me.PnlEmail.Controls.Add(Me.BtnExportBookmarks)
		Me.PnlEmail.Controls.Add(Me.BtnEmailBookmarks)
		Me.PnlEmail.Controls.Add(Me.TxtSmtp)
		Me.PnlEmail.Controls.Add(Me.Label9)
		Me.PnlEmail.Controls.Add(Me.Txtemail)
		Me.PnlEmail.Controls.Add(Me.BtnResetAdmPass)
		Me.PnlEmail.Controls.Add(Me.ChkSendMail)
		Me.PnlEmail.Controls.Add(Me.Label7)
		Me.PnlEmail.Controls.Add(Me.BtnChangeAdminPassword)
		Me.PnlEmail.Location = New System.Drawing.Point(16, 24)
		Me.PnlEmail.Name = "PnlEmail"
		Me.PnlEmail.Size = New System.Drawing.Size(336, 176)
		Me.PnlEmail.TabIndex = 9
		'
		'BtnResetAdmPass
		'
		Me.BtnResetAdmPass.Location = New System.Drawing.Point(8, 131)
		Me.BtnResetAdmPass.Name = "BtnResetAdmPass"
		Me.BtnResetAdmPass.Size = New System.Drawing.Size(137, 23)
		Me.BtnResetAdmPass.TabIndex = 7
		Me.BtnResetAdmPass.Text = "Reset Password"
		'
		'LnkAdmin
		'
		Me.LnkAdmin.Location = New System.Drawing.Point(120, 112)
		Me.LnkAdmin.Name = "LnkAdmin"
		Me.LnkAdmin.Size = New System.Drawing.Size(152, 23)
		Me.LnkAdmin.TabIndex = 7
		Me.LnkAdmin.TabStop = True
		Me.LnkAdmin.Text = "Click Here to View Details"
		'
		'GBLogSettings
		'
		Me.GBLogSettings.Controls.Add(Me.txtDownloadLog)
		Me.GBLogSettings.Controls.Add(Me.BtnDownloadPath)
		Me.GBLogSettings.Controls.Add(Me.BtnTMUpload)
		Me.GBLogSettings.Controls.Add(Me.lDownloadLog)
		Me.GBLogSettings.Controls.Add(Me.txtUploadLog)
		Me.GBLogSettings.Controls.Add(Me.lUploadLog)
		Me.GBLogSettings.Controls.Add(Me.chkDownload)
		Me.GBLogSettings.Controls.Add(Me.chkUpload)
		Me.GBLogSettings.Location = New System.Drawing.Point(640, 440)
		Me.GBLogSettings.Name = "GBLogSettings"
		Me.GBLogSettings.Size = New System.Drawing.Size(368, 308)
		Me.GBLogSettings.TabIndex = 6
		Me.GBLogSettings.TabStop = False
		Me.GBLogSettings.Text = "Log Settings"
		'
		'GBFileTransfer
		'
		Me.GBFileTransfer.Controls.Add(Me.ChkShowHidden)
		Me.GBFileTransfer.Controls.Add(Me.Label1)
		Me.GBFileTransfer.Controls.Add(Me.RBOverwrite)
		Me.GBFileTransfer.Controls.Add(Me.RBRename)
		Me.GBFileTransfer.Controls.Add(Me.RBResume)
		Me.GBFileTransfer.Location = New System.Drawing.Point(216, 464)
		Me.GBFileTransfer.Name = "GBFileTransfer"
		Me.GBFileTransfer.Size = New System.Drawing.Size(368, 308)
		Me.GBFileTransfer.TabIndex = 7
		Me.GBFileTransfer.TabStop = False
		Me.GBFileTransfer.Text = "File Transfer Settings"
		'
		'ChkShowHidden
		'
		Me.ChkShowHidden.Location = New System.Drawing.Point(32, 26)
		Me.ChkShowHidden.Name = "ChkShowHidden"
		Me.ChkShowHidden.Size = New System.Drawing.Size(144, 16)
		Me.ChkShowHidden.TabIndex = 0
		Me.ChkShowHidden.Text = "Show Hidden Files"
		'
		'options
		'
		Me.AcceptButton = Me.BtnOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.BtnCancel
		Me.ClientSize = New System.Drawing.Size(570, 359)
		Me.Controls.Add(Me.GBFileTransfer)
		Me.Controls.Add(Me.GBLogSettings)
		Me.Controls.Add(Me.GBAdministratorSettings)
		Me.Controls.Add(Me.GBConnectionSettings)
		Me.Controls.Add(Me.OptionTree)
		Me.Controls.Add(Me.BtnCancel)
		Me.Controls.Add(Me.BtnOk)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "options"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Options"
		CType(Me.UDLoginAttempts, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.UDDelayLoginretry, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.UDIdleTimeout, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.UDConnectionTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GBConnectionSettings.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.NumKeepALive, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GBAdministratorSettings.ResumeLayout(False)
		Me.PnlEmail.ResumeLayout(False)
		Me.GBLogSettings.ResumeLayout(False)
		Me.GBFileTransfer.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
