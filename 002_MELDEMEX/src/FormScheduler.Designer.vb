<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormScheduler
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
    Friend WithEvents LvRemote As MeldeMexListView
    Friend WithEvents CHRemoteName As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHRemoteSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHRemoteDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHRemoteFlags As System.Windows.Forms.ColumnHeader
    Friend WithEvents ILFiles As System.Windows.Forms.ImageList
    Friend WithEvents PnlRemote As System.Windows.Forms.Panel
    Friend WithEvents PanelRemoteTop As System.Windows.Forms.Panel
    Friend WithEvents CmbRemote As System.Windows.Forms.ComboBox
    Friend WithEvents BtnRemote As System.Windows.Forms.Button
    Friend WithEvents LblRemotetop As System.Windows.Forms.Label
    Friend WithEvents sbRemote As System.Windows.Forms.StatusBar
    Friend WithEvents SBPRemote As System.Windows.Forms.StatusBarPanel
    Friend WithEvents CMSites As System.Windows.Forms.ContextMenu
    Friend WithEvents SBPRemoteSelected As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ILImageFiles As System.Windows.Forms.ImageList
    Friend WithEvents IFiles As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents LblSelectedPath As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.   
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormScheduler))
        Me.CHRemoteName = New System.Windows.Forms.ColumnHeader
        Me.CHRemoteSize = New System.Windows.Forms.ColumnHeader
        Me.CHRemoteDate = New System.Windows.Forms.ColumnHeader
        Me.CHRemoteFlags = New System.Windows.Forms.ColumnHeader
        Me.ILFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.PnlRemote = New System.Windows.Forms.Panel
        Me.LvRemote = New MeldeMexListView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LblSelectedPath = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOk = New System.Windows.Forms.Button
        Me.sbRemote = New System.Windows.Forms.StatusBar
        Me.SBPRemote = New System.Windows.Forms.StatusBarPanel
        Me.SBPRemoteSelected = New System.Windows.Forms.StatusBarPanel
        Me.PanelRemoteTop = New System.Windows.Forms.Panel
        Me.CmbRemote = New System.Windows.Forms.ComboBox
        Me.BtnRemote = New System.Windows.Forms.Button
        Me.LblRemotetop = New System.Windows.Forms.Label
        Me.ILImageFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.CMSites = New System.Windows.Forms.ContextMenu
        Me.IFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.PnlRemote.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.SBPRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBPRemoteSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRemoteTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'CHRemoteName
        '
        Me.CHRemoteName.Text = "Name"
        Me.CHRemoteName.Width = 121
        '
        'CHRemoteSize
        '
        Me.CHRemoteSize.Text = "Size"
        Me.CHRemoteSize.Width = 67
        '
        'CHRemoteDate
        '
        Me.CHRemoteDate.Text = "Date"
        Me.CHRemoteDate.Width = 84
        '
        'CHRemoteFlags
        '
        Me.CHRemoteFlags.Text = "Flags"
        '
        'ILFiles
        '
        Me.ILFiles.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILFiles.ImageStream = CType(resources.GetObject("ILFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILFiles.TransparentColor = System.Drawing.Color.Transparent
        '
        'PnlRemote
        '
        Me.PnlRemote.BackColor = System.Drawing.Color.Transparent
        Me.PnlRemote.Controls.Add(Me.LvRemote)
        Me.PnlRemote.Controls.Add(Me.Panel1)
        Me.PnlRemote.Controls.Add(Me.sbRemote)
        Me.PnlRemote.Controls.Add(Me.PanelRemoteTop)
        Me.PnlRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlRemote.Location = New System.Drawing.Point(0, 0)
        Me.PnlRemote.Name = "PnlRemote"
        Me.PnlRemote.Size = New System.Drawing.Size(338, 325)
        Me.PnlRemote.TabIndex = 5
        '
        'LvRemote
        '
        Me.LvRemote.AllowDrop = True
        Me.LvRemote.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHRemoteName, Me.CHRemoteSize, Me.CHRemoteDate, Me.CHRemoteFlags})
        Me.LvRemote.ConnectionTimeOut = 0
        Me.LvRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvRemote.FullRowSelect = True
        Me.LvRemote.HideSelection = False
        Me.LvRemote.LabelEdit = True
        Me.LvRemote.LargeImageList = Me.ILFiles
        Me.LvRemote.Location = New System.Drawing.Point(0, 20)
        Me.LvRemote.LoginRetryDelay = 0
        Me.LvRemote.MaxAttempts = 0
        Me.LvRemote.Name = "LvRemote"
        Me.LvRemote.Size = New System.Drawing.Size(338, 251)
        Me.LvRemote.SmallImageList = Me.ILFiles
        Me.LvRemote.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvRemote.TabIndex = 0
        Me.LvRemote.TotalLoginRetries = 0
        Me.LvRemote.View = System.Windows.Forms.View.Details
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.LblSelectedPath)
        Me.Panel1.Controls.Add(Me.BtnCancel)
        Me.Panel1.Controls.Add(Me.BtnOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 271)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(338, 32)
        Me.Panel1.TabIndex = 6
        '
        'LblSelectedPath
        '
        Me.LblSelectedPath.Location = New System.Drawing.Point(16, 8)
        Me.LblSelectedPath.Name = "LblSelectedPath"
        Me.LblSelectedPath.TabIndex = 2
        Me.LblSelectedPath.Visible = False
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(244, 4)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(88, 24)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Enabled = False
        Me.BtnOk.Location = New System.Drawing.Point(154, 4)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(88, 24)
        Me.BtnOk.TabIndex = 0
        Me.BtnOk.Text = "Ok"
        '
        'sbRemote
        '
        Me.sbRemote.Location = New System.Drawing.Point(0, 303)
        Me.sbRemote.Name = "sbRemote"
        Me.sbRemote.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBPRemote, Me.SBPRemoteSelected})
        Me.sbRemote.ShowPanels = True
        Me.sbRemote.Size = New System.Drawing.Size(338, 22)
        Me.sbRemote.SizingGrip = False
        Me.sbRemote.TabIndex = 4
        '
        'SBPRemote
        '
        Me.SBPRemote.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBPRemote.MinWidth = 0
        Me.SBPRemote.Width = 338
        '
        'SBPRemoteSelected
        '
        Me.SBPRemoteSelected.MinWidth = 0
        Me.SBPRemoteSelected.Width = 0
        '
        'PanelRemoteTop
        '
        Me.PanelRemoteTop.BackColor = System.Drawing.Color.Transparent
        Me.PanelRemoteTop.Controls.Add(Me.CmbRemote)
        Me.PanelRemoteTop.Controls.Add(Me.BtnRemote)
        Me.PanelRemoteTop.Controls.Add(Me.LblRemotetop)
        Me.PanelRemoteTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelRemoteTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelRemoteTop.Name = "PanelRemoteTop"
        Me.PanelRemoteTop.Size = New System.Drawing.Size(338, 20)
        Me.PanelRemoteTop.TabIndex = 2
        '
        'CmbRemote
        '
        Me.CmbRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CmbRemote.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbRemote.DropDownWidth = 255
        Me.CmbRemote.IntegralHeight = False
        Me.CmbRemote.Location = New System.Drawing.Point(26, 0)
        Me.CmbRemote.Name = "CmbRemote"
        Me.CmbRemote.Size = New System.Drawing.Size(312, 21)
        Me.CmbRemote.Sorted = True
        Me.CmbRemote.TabIndex = 2
        Me.CmbRemote.TabStop = False
        '
        'BtnRemote
        '
        Me.BtnRemote.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRemote.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnRemote.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.BtnRemote.ImageIndex = 0
        Me.BtnRemote.ImageList = Me.ILFiles
        Me.BtnRemote.Location = New System.Drawing.Point(0, 0)
        Me.BtnRemote.Name = "BtnRemote"
        Me.BtnRemote.Size = New System.Drawing.Size(26, 20)
        Me.BtnRemote.TabIndex = 1
        Me.BtnRemote.TabStop = False
        '
        'LblRemotetop
        '
        Me.LblRemotetop.BackColor = System.Drawing.Color.Transparent
        Me.LblRemotetop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblRemotetop.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblRemotetop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRemotetop.ForeColor = System.Drawing.Color.Black
        Me.LblRemotetop.Location = New System.Drawing.Point(0, 0)
        Me.LblRemotetop.Name = "LblRemotetop"
        Me.LblRemotetop.Size = New System.Drawing.Size(338, 0)
        Me.LblRemotetop.TabIndex = 0
        Me.LblRemotetop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblRemotetop.Visible = False
        '
        'ILImageFiles
        '
        Me.ILImageFiles.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILImageFiles.ImageStream = CType(resources.GetObject("ILImageFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILImageFiles.TransparentColor = System.Drawing.Color.Transparent
        '
        'IFiles
        '
        Me.IFiles.ImageSize = New System.Drawing.Size(16, 16)
        Me.IFiles.ImageStream = CType(resources.GetObject("IFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IFiles.TransparentColor = System.Drawing.Color.Transparent
        '
        'FormScheduler
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(338, 325)
        Me.Controls.Add(Me.PnlRemote)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormScheduler"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MELDEMEX MESSENGER"
        Me.PnlRemote.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.SBPRemote, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBPRemoteSelected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRemoteTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
