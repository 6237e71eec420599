Partial Class FrmSites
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSites))
        Me.TvSites = New System.Windows.Forms.TreeView
        Me.CMTvSites = New System.Windows.Forms.ContextMenu
        Me.MIProtect = New System.Windows.Forms.MenuItem
        Me.MIProtectLogging = New System.Windows.Forms.MenuItem
        Me.MISep = New System.Windows.Forms.MenuItem
        Me.MIAddFolder = New System.Windows.Forms.MenuItem
        Me.MIAddSite = New System.Windows.Forms.MenuItem
        Me.MIDel = New System.Windows.Forms.MenuItem
        Me.MIRename = New System.Windows.Forms.MenuItem
        Me.MISep1 = New System.Windows.Forms.MenuItem
        Me.MIClone = New System.Windows.Forms.MenuItem
        Me.ILTvSites = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LblComments = New System.Windows.Forms.Label
        Me.TxtComments = New System.Windows.Forms.TextBox
        Me.BtnConnection = New System.Windows.Forms.Button
        Me.LblConnection = New System.Windows.Forms.Label
        Me.txtSnapShotAvailable = New System.Windows.Forms.TextBox
        Me.lblServerType = New System.Windows.Forms.Label
        Me.CmbServerType = New System.Windows.Forms.ComboBox
        Me.LblSnapshot = New System.Windows.Forms.Label
        Me.TxtPort = New System.Windows.Forms.TextBox
        Me.LblPort = New System.Windows.Forms.Label
        Me.TxtStartupdir = New System.Windows.Forms.TextBox
        Me.LblStartDir = New System.Windows.Forms.Label
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.LblPassword = New System.Windows.Forms.Label
        Me.TxtUsername = New System.Windows.Forms.TextBox
        Me.LblUsername = New System.Windows.Forms.Label
        Me.TxtHost = New System.Windows.Forms.TextBox
        Me.LblHost = New System.Windows.Forms.Label
        Me.GrbLogonType = New System.Windows.Forms.GroupBox
        Me.RbNormal = New System.Windows.Forms.RadioButton
        Me.RbAnonymous = New System.Windows.Forms.RadioButton
        Me.LblThreadsStatus = New System.Windows.Forms.Label
        Me.UDThreads = New System.Windows.Forms.NumericUpDown
        Me.BtnOk = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.btnClone = New System.Windows.Forms.Button
        Me.BtnImportBookmarks = New System.Windows.Forms.Button
        Me.BtnDel = New System.Windows.Forms.Button
        Me.BtnAddSite = New System.Windows.Forms.Button
        Me.BtnAddFolder = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.LLblPass = New System.Windows.Forms.LinkLabel
        Me.GBEncOrDec = New System.Windows.Forms.GroupBox
        Me.BtnApply = New System.Windows.Forms.Button
        Me.BtnEMail = New System.Windows.Forms.Button
        Me.TxtPwd = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CHKEncrypt = New System.Windows.Forms.CheckBox
        Me.CHKDecrypt = New System.Windows.Forms.CheckBox
        Me.BtnFirewallSettings = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GrbLogonType.SuspendLayout()
        CType(Me.UDThreads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBEncOrDec.SuspendLayout()
        Me.SuspendLayout()
        '
        'TvSites
        '
        Me.TvSites.ContextMenu = Me.CMTvSites
        Me.TvSites.FullRowSelect = True
        Me.TvSites.HideSelection = False
        Me.TvSites.ImageList = Me.ILTvSites
        Me.TvSites.Indent = 15
        Me.TvSites.ItemHeight = 16
        Me.TvSites.LabelEdit = True
        Me.TvSites.Location = New System.Drawing.Point(8, 10)
        Me.TvSites.Name = "TvSites"
        Me.TvSites.Size = New System.Drawing.Size(248, 228)
        Me.TvSites.TabIndex = 1
        '
        'CMTvSites
        '
        Me.CMTvSites.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIProtect, Me.MIProtectLogging, Me.MISep, Me.MIAddFolder, Me.MIAddSite, Me.MIDel, Me.MIRename, Me.MISep1, Me.MIClone})
        '
        'MIProtect
        '
        Me.MIProtect.Index = 0
        Me.MIProtect.Text = "Protect Site info"
        '
        'MIProtectLogging
        '
        Me.MIProtectLogging.Index = 1
        Me.MIProtectLogging.Text = "Protect Logging In"
        '
        'MISep
        '
        Me.MISep.Index = 2
        Me.MISep.Text = "-"
        '
        'MIAddFolder
        '
        Me.MIAddFolder.Index = 3
        Me.MIAddFolder.Text = "Add &folder"
        '
        'MIAddSite
        '
        Me.MIAddSite.Index = 4
        Me.MIAddSite.Text = "Add &site"
        '
        'MIDel
        '
        Me.MIDel.Index = 5
        Me.MIDel.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.MIDel.Text = "&Delete"
        '
        'MIRename
        '
        Me.MIRename.Index = 6
        Me.MIRename.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.MIRename.Text = "Rename"
        '
        'MISep1
        '
        Me.MISep1.Index = 7
        Me.MISep1.Text = "-"
        '
        'MIClone
        '
        Me.MIClone.Index = 8
        Me.MIClone.Text = "Clone site"
        '
        'ILTvSites
        '
        Me.ILTvSites.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILTvSites.ImageStream = CType(resources.GetObject("ILTvSites.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILTvSites.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LblComments)
        Me.GroupBox1.Controls.Add(Me.TxtComments)
        Me.GroupBox1.Controls.Add(Me.BtnConnection)
        Me.GroupBox1.Controls.Add(Me.LblConnection)
        Me.GroupBox1.Controls.Add(Me.txtSnapShotAvailable)
        Me.GroupBox1.Controls.Add(Me.lblServerType)
        Me.GroupBox1.Controls.Add(Me.CmbServerType)
        Me.GroupBox1.Controls.Add(Me.LblSnapshot)
        Me.GroupBox1.Controls.Add(Me.TxtPort)
        Me.GroupBox1.Controls.Add(Me.LblPort)
        Me.GroupBox1.Controls.Add(Me.TxtStartupdir)
        Me.GroupBox1.Controls.Add(Me.LblStartDir)
        Me.GroupBox1.Controls.Add(Me.TxtPassword)
        Me.GroupBox1.Controls.Add(Me.LblPassword)
        Me.GroupBox1.Controls.Add(Me.TxtUsername)
        Me.GroupBox1.Controls.Add(Me.LblUsername)
        Me.GroupBox1.Controls.Add(Me.TxtHost)
        Me.GroupBox1.Controls.Add(Me.LblHost)
        Me.GroupBox1.Controls.Add(Me.GrbLogonType)
        Me.GroupBox1.Location = New System.Drawing.Point(262, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(238, 426)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Site details"
        '
        'LblComments
        '
        Me.LblComments.Enabled = False
        Me.LblComments.Location = New System.Drawing.Point(9, 230)
        Me.LblComments.Name = "LblComments"
        Me.LblComments.Size = New System.Drawing.Size(112, 16)
        Me.LblComments.TabIndex = 18
        Me.LblComments.Text = "Comments"
        '
        'TxtComments
        '
        Me.TxtComments.Enabled = False
        Me.TxtComments.Location = New System.Drawing.Point(9, 248)
        Me.TxtComments.Multiline = True
        Me.TxtComments.Name = "TxtComments"
        Me.TxtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtComments.Size = New System.Drawing.Size(215, 57)
        Me.TxtComments.TabIndex = 17
        Me.TxtComments.Text = ""
        '
        'BtnConnection
        '
        Me.BtnConnection.Enabled = False
        Me.BtnConnection.Location = New System.Drawing.Point(186, 379)
        Me.BtnConnection.Name = "BtnConnection"
        Me.BtnConnection.Size = New System.Drawing.Size(38, 23)
        Me.BtnConnection.TabIndex = 16
        Me.BtnConnection.Text = "Test"
        '
        'LblConnection
        '
        Me.LblConnection.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblConnection.ForeColor = System.Drawing.Color.Red
        Me.LblConnection.Location = New System.Drawing.Point(9, 378)
        Me.LblConnection.Name = "LblConnection"
        Me.LblConnection.Size = New System.Drawing.Size(167, 24)
        Me.LblConnection.TabIndex = 15
        Me.LblConnection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSnapShotAvailable
        '
        Me.txtSnapShotAvailable.Location = New System.Drawing.Point(79, 346)
        Me.txtSnapShotAvailable.Multiline = True
        Me.txtSnapShotAvailable.Name = "txtSnapShotAvailable"
        Me.txtSnapShotAvailable.ReadOnly = True
        Me.txtSnapShotAvailable.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSnapShotAvailable.Size = New System.Drawing.Size(145, 20)
        Me.txtSnapShotAvailable.TabIndex = 13
        Me.txtSnapShotAvailable.Text = ""
        '
        'lblServerType
        '
        Me.lblServerType.AutoSize = True
        Me.lblServerType.Enabled = False
        Me.lblServerType.Location = New System.Drawing.Point(9, 60)
        Me.lblServerType.Name = "lblServerType"
        Me.lblServerType.Size = New System.Drawing.Size(72, 16)
        Me.lblServerType.TabIndex = 4
        Me.lblServerType.Tag = "HOST"
        Me.lblServerType.Text = "&Server Type :"
        '
        'CmbServerType
        '
        Me.CmbServerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbServerType.Enabled = False
        Me.CmbServerType.Items.AddRange(New Object() {"FTP", "SFTP Using SSH2"})
        Me.CmbServerType.Location = New System.Drawing.Point(9, 80)
        Me.CmbServerType.Name = "CmbServerType"
        Me.CmbServerType.Size = New System.Drawing.Size(215, 21)
        Me.CmbServerType.TabIndex = 5
        '
        'LblSnapshot
        '
        Me.LblSnapshot.Enabled = False
        Me.LblSnapshot.Location = New System.Drawing.Point(9, 348)
        Me.LblSnapshot.Name = "LblSnapshot"
        Me.LblSnapshot.Size = New System.Drawing.Size(64, 16)
        Me.LblSnapshot.TabIndex = 12
        Me.LblSnapshot.Text = "Snapshot :"
        '
        'TxtPort
        '
        Me.TxtPort.Enabled = False
        Me.TxtPort.Location = New System.Drawing.Point(192, 34)
        Me.TxtPort.Name = "TxtPort"
        Me.TxtPort.Size = New System.Drawing.Size(32, 20)
        Me.TxtPort.TabIndex = 3
        Me.TxtPort.Tag = "3"
        Me.TxtPort.Text = "21"
        '
        'LblPort
        '
        Me.LblPort.AutoSize = True
        Me.LblPort.Enabled = False
        Me.LblPort.Location = New System.Drawing.Point(192, 16)
        Me.LblPort.Name = "LblPort"
        Me.LblPort.Size = New System.Drawing.Size(31, 16)
        Me.LblPort.TabIndex = 2
        Me.LblPort.Text = "Por&t :"
        '
        'TxtStartupdir
        '
        Me.TxtStartupdir.Enabled = False
        Me.TxtStartupdir.Location = New System.Drawing.Point(111, 314)
        Me.TxtStartupdir.Name = "TxtStartupdir"
        Me.TxtStartupdir.Size = New System.Drawing.Size(113, 20)
        Me.TxtStartupdir.TabIndex = 11
        Me.TxtStartupdir.Tag = "STARTUP"
        Me.TxtStartupdir.Text = ""
        '
        'LblStartDir
        '
        Me.LblStartDir.AutoSize = True
        Me.LblStartDir.Enabled = False
        Me.LblStartDir.Location = New System.Drawing.Point(9, 316)
        Me.LblStartDir.Name = "LblStartDir"
        Me.LblStartDir.Size = New System.Drawing.Size(95, 16)
        Me.LblStartDir.TabIndex = 10
        Me.LblStartDir.Text = "&Startup Directory :"
        '
        'TxtPassword
        '
        Me.TxtPassword.Enabled = False
        Me.TxtPassword.Location = New System.Drawing.Point(9, 206)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(215, 20)
        Me.TxtPassword.TabIndex = 9
        Me.TxtPassword.Tag = "3"
        Me.TxtPassword.Text = ""
        '
        'LblPassword
        '
        Me.LblPassword.AutoSize = True
        Me.LblPassword.Enabled = False
        Me.LblPassword.Location = New System.Drawing.Point(9, 188)
        Me.LblPassword.Name = "LblPassword"
        Me.LblPassword.Size = New System.Drawing.Size(54, 16)
        Me.LblPassword.TabIndex = 8
        Me.LblPassword.Text = "&Password"
        '
        'TxtUsername
        '
        Me.TxtUsername.Enabled = False
        Me.TxtUsername.Location = New System.Drawing.Point(9, 165)
        Me.TxtUsername.Name = "TxtUsername"
        Me.TxtUsername.Size = New System.Drawing.Size(215, 20)
        Me.TxtUsername.TabIndex = 7
        Me.TxtUsername.Tag = "USERNAME"
        Me.TxtUsername.Text = ""
        '
        'LblUsername
        '
        Me.LblUsername.AutoSize = True
        Me.LblUsername.Enabled = False
        Me.LblUsername.Location = New System.Drawing.Point(9, 147)
        Me.LblUsername.Name = "LblUsername"
        Me.LblUsername.Size = New System.Drawing.Size(56, 16)
        Me.LblUsername.TabIndex = 6
        Me.LblUsername.Text = "&Username"
        '
        'TxtHost
        '
        Me.TxtHost.Enabled = False
        Me.TxtHost.Location = New System.Drawing.Point(9, 34)
        Me.TxtHost.Name = "TxtHost"
        Me.TxtHost.Size = New System.Drawing.Size(175, 20)
        Me.TxtHost.TabIndex = 1
        Me.TxtHost.Tag = "HOST"
        Me.TxtHost.Text = ""
        '
        'LblHost
        '
        Me.LblHost.AutoSize = True
        Me.LblHost.Enabled = False
        Me.LblHost.Location = New System.Drawing.Point(9, 16)
        Me.LblHost.Name = "LblHost"
        Me.LblHost.Size = New System.Drawing.Size(34, 16)
        Me.LblHost.TabIndex = 0
        Me.LblHost.Tag = "HOST"
        Me.LblHost.Text = "&Host :"
        '
        'GrbLogonType
        '
        Me.GrbLogonType.Controls.Add(Me.RbNormal)
        Me.GrbLogonType.Controls.Add(Me.RbAnonymous)
        Me.GrbLogonType.Enabled = False
        Me.GrbLogonType.Location = New System.Drawing.Point(16, 104)
        Me.GrbLogonType.Name = "GrbLogonType"
        Me.GrbLogonType.Size = New System.Drawing.Size(208, 40)
        Me.GrbLogonType.TabIndex = 14
        Me.GrbLogonType.TabStop = False
        Me.GrbLogonType.Text = "Logontype"
        '
        'RbNormal
        '
        Me.RbNormal.Location = New System.Drawing.Point(114, 14)
        Me.RbNormal.Name = "RbNormal"
        Me.RbNormal.Size = New System.Drawing.Size(72, 24)
        Me.RbNormal.TabIndex = 1
        Me.RbNormal.Text = "Normal"
        '
        'RbAnonymous
        '
        Me.RbAnonymous.Location = New System.Drawing.Point(8, 14)
        Me.RbAnonymous.Name = "RbAnonymous"
        Me.RbAnonymous.TabIndex = 0
        Me.RbAnonymous.Text = "Anonymous"
        '
        'LblThreadsStatus
        '
        Me.LblThreadsStatus.Location = New System.Drawing.Point(0, 0)
        Me.LblThreadsStatus.Name = "LblThreadsStatus"
        Me.LblThreadsStatus.TabIndex = 0
        '
        'UDThreads
        '
        Me.UDThreads.Location = New System.Drawing.Point(0, 0)
        Me.UDThreads.Name = "UDThreads"
        Me.UDThreads.TabIndex = 0
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(329, 438)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 4
        Me.BtnOk.Text = "Connect"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(421, 438)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(80, 24)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "Exit"
        '
        'btnClone
        '
        Me.btnClone.BackColor = System.Drawing.SystemColors.Control
        Me.btnClone.Location = New System.Drawing.Point(94, 276)
        Me.btnClone.Name = "btnClone"
        Me.btnClone.Size = New System.Drawing.Size(80, 24)
        Me.btnClone.TabIndex = 4
        Me.btnClone.Tag = "1"
        Me.btnClone.Text = "&Clone Site"
        '
        'BtnImportBookmarks
        '
        Me.BtnImportBookmarks.Location = New System.Drawing.Point(8, 276)
        Me.BtnImportBookmarks.Name = "BtnImportBookmarks"
        Me.BtnImportBookmarks.Size = New System.Drawing.Size(80, 24)
        Me.BtnImportBookmarks.TabIndex = 0
        Me.BtnImportBookmarks.Text = "Import sites"
        '
        'BtnDel
        '
        Me.BtnDel.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDel.Location = New System.Drawing.Point(178, 246)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(80, 24)
        Me.BtnDel.TabIndex = 3
        Me.BtnDel.Text = "&Delete"
        '
        'BtnAddSite
        '
        Me.BtnAddSite.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAddSite.Location = New System.Drawing.Point(8, 246)
        Me.BtnAddSite.Name = "BtnAddSite"
        Me.BtnAddSite.Size = New System.Drawing.Size(80, 24)
        Me.BtnAddSite.TabIndex = 2
        Me.BtnAddSite.Tag = "1"
        Me.BtnAddSite.Text = "Add &Site"
        '
        'BtnAddFolder
        '
        Me.BtnAddFolder.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAddFolder.Location = New System.Drawing.Point(94, 246)
        Me.BtnAddFolder.Name = "BtnAddFolder"
        Me.BtnAddFolder.Size = New System.Drawing.Size(80, 24)
        Me.BtnAddFolder.TabIndex = 1
        Me.BtnAddFolder.Tag = "0"
        Me.BtnAddFolder.Text = "Add &Folder"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "*.dat"
        Me.OpenFileDialog1.Filter = "Bookmark Files|*.dat"
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.Title = "Bookmark files"
        '
        'LLblPass
        '
        Me.LLblPass.AutoSize = True
        Me.LLblPass.Location = New System.Drawing.Point(298, 176)
        Me.LLblPass.Name = "LLblPass"
        Me.LLblPass.Size = New System.Drawing.Size(129, 16)
        Me.LLblPass.TabIndex = 12
        Me.LLblPass.TabStop = True
        Me.LLblPass.Text = "Click here to view details"
        Me.LLblPass.Visible = False
        '
        'GBEncOrDec
        '
        Me.GBEncOrDec.Controls.Add(Me.BtnApply)
        Me.GBEncOrDec.Controls.Add(Me.BtnEMail)
        Me.GBEncOrDec.Controls.Add(Me.TxtPwd)
        Me.GBEncOrDec.Controls.Add(Me.Label3)
        Me.GBEncOrDec.Controls.Add(Me.CHKEncrypt)
        Me.GBEncOrDec.Controls.Add(Me.CHKDecrypt)
        Me.GBEncOrDec.Enabled = False
        Me.GBEncOrDec.Location = New System.Drawing.Point(8, 306)
        Me.GBEncOrDec.Name = "GBEncOrDec"
        Me.GBEncOrDec.Size = New System.Drawing.Size(250, 126)
        Me.GBEncOrDec.TabIndex = 3
        Me.GBEncOrDec.TabStop = False
        Me.GBEncOrDec.Text = "  Encryption/Decryption Settings "
        '
        'BtnApply
        '
        Me.BtnApply.Location = New System.Drawing.Point(152, 88)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(80, 24)
        Me.BtnApply.TabIndex = 19
        Me.BtnApply.Text = "Apply"
        '
        'BtnEMail
        '
        Me.BtnEMail.Location = New System.Drawing.Point(64, 88)
        Me.BtnEMail.Name = "BtnEMail"
        Me.BtnEMail.Size = New System.Drawing.Size(80, 24)
        Me.BtnEMail.TabIndex = 18
        Me.BtnEMail.Text = "Forgot Key"
        '
        'TxtPwd
        '
        Me.TxtPwd.Location = New System.Drawing.Point(40, 63)
        Me.TxtPwd.Name = "TxtPwd"
        Me.TxtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPwd.Size = New System.Drawing.Size(192, 20)
        Me.TxtPwd.TabIndex = 4
        Me.TxtPwd.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Key :"
        '
        'CHKEncrypt
        '
        Me.CHKEncrypt.Location = New System.Drawing.Point(9, 14)
        Me.CHKEncrypt.Name = "CHKEncrypt"
        Me.CHKEncrypt.Size = New System.Drawing.Size(224, 24)
        Me.CHKEncrypt.TabIndex = 0
        Me.CHKEncrypt.Text = "Encrypt Automatically while Uploading"
        '
        'CHKDecrypt
        '
        Me.CHKDecrypt.Location = New System.Drawing.Point(9, 36)
        Me.CHKDecrypt.Name = "CHKDecrypt"
        Me.CHKDecrypt.Size = New System.Drawing.Size(232, 24)
        Me.CHKDecrypt.TabIndex = 1
        Me.CHKDecrypt.Text = "Decrypt Automatically while Downloading"
        '
        'BtnFirewallSettings
        '
        Me.BtnFirewallSettings.Location = New System.Drawing.Point(178, 276)
        Me.BtnFirewallSettings.Name = "BtnFirewallSettings"
        Me.BtnFirewallSettings.Size = New System.Drawing.Size(80, 24)
        Me.BtnFirewallSettings.TabIndex = 17
        Me.BtnFirewallSettings.Text = "Advanced.."
        '
        'FrmSites
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(506, 469)
        Me.Controls.Add(Me.BtnFirewallSettings)
        Me.Controls.Add(Me.GBEncOrDec)
        Me.Controls.Add(Me.LLblPass)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.TvSites)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnAddSite)
        Me.Controls.Add(Me.BtnAddFolder)
        Me.Controls.Add(Me.BtnDel)
        Me.Controls.Add(Me.BtnImportBookmarks)
        Me.Controls.Add(Me.btnClone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSites"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Site Manager"
        Me.GroupBox1.ResumeLayout(False)
        Me.GrbLogonType.ResumeLayout(False)
        CType(Me.UDThreads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBEncOrDec.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TvSites As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtPort As System.Windows.Forms.TextBox
    Friend WithEvents LblPort As System.Windows.Forms.Label
    Friend WithEvents TxtStartupdir As System.Windows.Forms.TextBox
    Friend WithEvents LblStartDir As System.Windows.Forms.Label
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents LblPassword As System.Windows.Forms.Label
    Friend WithEvents LblUsername As System.Windows.Forms.Label
    Friend WithEvents TxtHost As System.Windows.Forms.TextBox
    Friend WithEvents LblHost As System.Windows.Forms.Label
    Friend WithEvents CMTvSites As System.Windows.Forms.ContextMenu
    Friend WithEvents MIProtect As System.Windows.Forms.MenuItem
    Friend WithEvents MIProtectLogging As System.Windows.Forms.MenuItem
    Friend WithEvents MIAddFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MIAddSite As System.Windows.Forms.MenuItem
    Friend WithEvents MIDel As System.Windows.Forms.MenuItem
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents MISep As System.Windows.Forms.MenuItem
    Friend WithEvents MIRename As System.Windows.Forms.MenuItem
    Friend WithEvents LblThreadsStatus As System.Windows.Forms.Label
    Friend WithEvents UDThreads As System.Windows.Forms.NumericUpDown
    Friend WithEvents BtnDel As System.Windows.Forms.Button
    Friend WithEvents BtnAddSite As System.Windows.Forms.Button
    Friend WithEvents BtnAddFolder As System.Windows.Forms.Button
    Friend WithEvents ILTvSites As System.Windows.Forms.ImageList
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BtnImportBookmarks As System.Windows.Forms.Button
    Friend WithEvents CmbServerType As System.Windows.Forms.ComboBox
    Friend WithEvents lblServerType As System.Windows.Forms.Label
    Friend WithEvents TxtUsername As System.Windows.Forms.TextBox
    Friend WithEvents LLblPass As System.Windows.Forms.LinkLabel
    Friend WithEvents txtSnapShotAvailable As System.Windows.Forms.TextBox
    Friend WithEvents MISep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MIClone As System.Windows.Forms.MenuItem
    Friend WithEvents btnClone As System.Windows.Forms.Button
    Friend WithEvents GBEncOrDec As System.Windows.Forms.GroupBox
    Friend WithEvents CHKEncrypt As System.Windows.Forms.CheckBox
    Friend WithEvents CHKDecrypt As System.Windows.Forms.CheckBox
    Friend WithEvents TxtPwd As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnEMail As System.Windows.Forms.Button
    Friend WithEvents BtnFirewallSettings As System.Windows.Forms.Button
    Friend WithEvents BtnApply As System.Windows.Forms.Button
    Friend WithEvents LblComments As System.Windows.Forms.Label
    Friend WithEvents TxtComments As System.Windows.Forms.TextBox
    Friend WithEvents BtnConnection As System.Windows.Forms.Button
    Friend WithEvents LblConnection As System.Windows.Forms.Label
    Friend WithEvents LblSnapshot As System.Windows.Forms.Label
    Friend WithEvents GrbLogonType As System.Windows.Forms.GroupBox
    Friend WithEvents RbNormal As System.Windows.Forms.RadioButton
    Friend WithEvents RbAnonymous As System.Windows.Forms.RadioButton
End Class
