Partial Class FrmScheduler
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmScheduler))
        Me.ILToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.TBBStart = New System.Windows.Forms.ToolBarButton
        Me.TBBSep3 = New System.Windows.Forms.ToolBarButton
        Me.TBBNew = New System.Windows.Forms.ToolBarButton
        Me.TBBEdit = New System.Windows.Forms.ToolBarButton
        Me.TBBDelete = New System.Windows.Forms.ToolBarButton
        Me.LVScheduler = New System.Windows.Forms.ListView
        Me.CHSite = New System.Windows.Forms.ColumnHeader
        Me.CHComments = New System.Windows.Forms.ColumnHeader
        Me.CHAction = New System.Windows.Forms.ColumnHeader
        Me.CHLocalFolder = New System.Windows.Forms.ColumnHeader
        Me.CHRemotefolder = New System.Windows.Forms.ColumnHeader
        Me.CHLogFile = New System.Windows.Forms.ColumnHeader
        Me.CHLastRunTime = New System.Windows.Forms.ColumnHeader
        Me.CHNextRunTime = New System.Windows.Forms.ColumnHeader
        Me.CHRemoteName = New System.Windows.Forms.ColumnHeader
        Me.CHRemoteSize = New System.Windows.Forms.ColumnHeader
        Me.CHRemoteDate = New System.Windows.Forms.ColumnHeader
        Me.CHRemoteFlags = New System.Windows.Forms.ColumnHeader
        Me.ILFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.PnlRemote = New System.Windows.Forms.Panel
        Me.LvRemote = New MELDEMEX.CFtpListView
        Me.sbRemote = New System.Windows.Forms.StatusBar
        Me.SBPRemote = New System.Windows.Forms.StatusBarPanel
        Me.SBPRemoteSelected = New System.Windows.Forms.StatusBarPanel
        Me.InternetStatus1 = New System.Windows.Forms.StatusBarPanel
        Me.InternetStatus2 = New System.Windows.Forms.StatusBarPanel
        Me.PanelRemoteTop = New System.Windows.Forms.Panel
        Me.CmbRemote = New System.Windows.Forms.ComboBox
        Me.BtnRemote = New System.Windows.Forms.Button
        Me.LblRemotetop = New System.Windows.Forms.Label
        Me.CMTransfer = New System.Windows.Forms.ContextMenu
        Me.MIOpen = New MELDEMEX.CMenu
        Me.MILocation = New MELDEMEX.CMenu
        Me.MIExplore = New MELDEMEX.CMenu
        Me.MISep3 = New MELDEMEX.CMenu
        Me.MIClearList = New MELDEMEX.CMenu
        Me.ILScheduler = New System.Windows.Forms.ImageList(Me.components)
        Me.SpltStatus = New System.Windows.Forms.Splitter
        Me.SPLTScheduler = New System.Windows.Forms.Splitter
        Me.RFTSvrMsg = New System.Windows.Forms.RichTextBox
        Me.SpltSchedular1 = New System.Windows.Forms.Splitter
        Me.MMScheduler = New System.Windows.Forms.MainMenu
        Me.MIFile = New MELDEMEX.CMenu
        Me.MIConnect = New MELDEMEX.CMenu
        Me.MIDisconnect = New MELDEMEX.CMenu
        Me.MIFileSep = New MELDEMEX.CMenu
        Me.MIOptions = New MELDEMEX.CMenu
        Me.MIShutdown = New MELDEMEX.CMenu
        Me.MILocal = New MELDEMEX.CMenu
        Me.MIRemote = New MELDEMEX.CMenu
        Me.MIRemoteDownload = New MELDEMEX.CMenu
        Me.ILMenuImages = New System.Windows.Forms.ImageList(Me.components)
        Me.MISep = New MELDEMEX.CMenu
        Me.MIRemoteCreateDirectory = New MELDEMEX.CMenu
        Me.MIRemoteRename = New MELDEMEX.CMenu
        Me.MIRemoteDelete = New MELDEMEX.CMenu
        Me.MIMove = New MELDEMEX.CMenu
        Me.MIRemoteRefreshDirectory = New MELDEMEX.CMenu
        Me.MIRemoteSep1 = New MELDEMEX.CMenu
        Me.MIRemoteSchedule = New MELDEMEX.CMenu
        Me.MIRemoteCopyPath = New MELDEMEX.CMenu
        Me.MIRemoteSep2 = New MELDEMEX.CMenu
        Me.MIRemoteSnapshot = New MELDEMEX.CMenu
        Me.MIRemoteDownloadNew = New MELDEMEX.CMenu
        Me.MISchedule = New MELDEMEX.CMenu
        Me.MIStart = New MELDEMEX.CMenu
        Me.MISep1 = New MELDEMEX.CMenu
        Me.MINew = New MELDEMEX.CMenu
        Me.MIEdit = New MELDEMEX.CMenu
        Me.MIDelete = New MELDEMEX.CMenu
        Me.MISep2 = New MELDEMEX.CMenu
        Me.MIClone = New MELDEMEX.CMenu
        Me.MISep4 = New MELDEMEX.CMenu
        Me.MIImportSch = New MELDEMEX.CMenu
        Me.MIExportSch = New MELDEMEX.CMenu
        Me.MIHelp = New MELDEMEX.CMenu
        Me.MIContents = New MELDEMEX.CMenu
        Me.MISupport = New MELDEMEX.CMenu
        Me.MIAbout = New MELDEMEX.CMenu
        Me.MICopyFile = New MELDEMEX.CMenu
        Me.MIPasteFile = New MELDEMEX.CMenu
        Me.MILocalUpload = New MELDEMEX.CMenu
        Me.MILocalSep1 = New MELDEMEX.CMenu
        Me.MILocalDelete = New MELDEMEX.CMenu
        Me.MILocalCreateDirectory = New MELDEMEX.CMenu
        Me.MILocalRename = New MELDEMEX.CMenu
        Me.MILocalRefresh = New MELDEMEX.CMenu
        Me.MILocalSep2 = New MELDEMEX.CMenu
        Me.MIOpenSelected = New MELDEMEX.CMenu
        Me.MIExploreCurDir = New MELDEMEX.CMenu
        Me.MIExploreCurDrv = New MELDEMEX.CMenu
        Me.MILocalSchedule = New MELDEMEX.CMenu
        Me.MILocalCopyPath = New MELDEMEX.CMenu
        Me.MILocalEncrypt = New MELDEMEX.CMenu
        Me.MILocalDecrypt = New MELDEMEX.CMenu
        Me.MILocalsep3 = New MELDEMEX.CMenu
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.CMScheduler = New System.Windows.Forms.ContextMenu
        Me.NIScheduler = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.CMNotifyIcon = New System.Windows.Forms.ContextMenu
        Me.MIUploadsPopUp = New System.Windows.Forms.MenuItem
        Me.MIDownloadsPopUp = New System.Windows.Forms.MenuItem
        Me.MIFailuresPopUp = New System.Windows.Forms.MenuItem
        Me.MIRunningPopUp = New System.Windows.Forms.MenuItem
        Me.MIPendingPopUp = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MIShowMe = New System.Windows.Forms.MenuItem
        Me.MiNIShutDown = New System.Windows.Forms.MenuItem
        Me.OpenQueueFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveQueueFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.PnlLocal = New System.Windows.Forms.Panel
        Me.LvLocal = New System.Windows.Forms.ListView
        Me.CHLocalName = New System.Windows.Forms.ColumnHeader
        Me.CHLocalSize = New System.Windows.Forms.ColumnHeader
        Me.CHLocalDate = New System.Windows.Forms.ColumnHeader
        Me.CMLocal = New System.Windows.Forms.ContextMenu
        Me.ILImageFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.SBLocal = New System.Windows.Forms.StatusBar
        Me.SBPLocal = New System.Windows.Forms.StatusBarPanel
        Me.SBPLocalSelected = New System.Windows.Forms.StatusBarPanel
        Me.PanelLocalTop = New System.Windows.Forms.Panel
        Me.CmbLocal = New System.Windows.Forms.ComboBox
        Me.BtnLocalFolderup = New System.Windows.Forms.Button
        Me.LblLocalTop = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PnlTabControls = New System.Windows.Forms.Panel
        Me.TCScheduler = New System.Windows.Forms.TabControl
        Me.TPQueue = New System.Windows.Forms.TabPage
        Me.LVQueue = New System.Windows.Forms.ListView
        Me.CHQueueSite = New System.Windows.Forms.ColumnHeader
        Me.CHQueueLocal = New System.Windows.Forms.ColumnHeader
        Me.CHQueueRemote = New System.Windows.Forms.ColumnHeader
        Me.CHSize = New System.Windows.Forms.ColumnHeader
        Me.PnlQueueAttempts = New System.Windows.Forms.Panel
        Me.LblAttempts = New System.Windows.Forms.Label
        Me.UPAttempts = New System.Windows.Forms.NumericUpDown
        Me.TBQueue = New System.Windows.Forms.ToolBar
        Me.TBBIdle = New System.Windows.Forms.ToolBarButton
        Me.TBBSep1 = New System.Windows.Forms.ToolBarButton
        Me.TBBClear = New System.Windows.Forms.ToolBarButton
        Me.TBBSep2 = New System.Windows.Forms.ToolBarButton
        Me.TBBSaveQueue = New System.Windows.Forms.ToolBarButton
        Me.TBBLoadQueue = New System.Windows.Forms.ToolBarButton
        Me.TPThreads = New System.Windows.Forms.TabPage
        Me.PnlThread = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblThreadsStatus = New System.Windows.Forms.Label
        Me.UDThreads = New System.Windows.Forms.NumericUpDown
        Me.TPFailures = New System.Windows.Forms.TabPage
        Me.LvFailures = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.TBFailures = New System.Windows.Forms.ToolBar
        Me.TBBResubmit = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.TBBClear1 = New System.Windows.Forms.ToolBarButton
        Me.TpDownloads = New System.Windows.Forms.TabPage
        Me.LVDownloads = New System.Windows.Forms.ListView
        Me.CHDownloadsSite = New System.Windows.Forms.ColumnHeader
        Me.CHDownloadsLocal = New System.Windows.Forms.ColumnHeader
        Me.CHDownloadsRemote = New System.Windows.Forms.ColumnHeader
        Me.CHDownloadsSize = New System.Windows.Forms.ColumnHeader
        Me.TbDownloads = New System.Windows.Forms.ToolBar
        Me.TBBDownloadsClear = New System.Windows.Forms.ToolBarButton
        Me.TpUploads = New System.Windows.Forms.TabPage
        Me.LvUploads = New System.Windows.Forms.ListView
        Me.CHUploadsSite = New System.Windows.Forms.ColumnHeader
        Me.CHUploadsLocal = New System.Windows.Forms.ColumnHeader
        Me.CHUploadsRemote = New System.Windows.Forms.ColumnHeader
        Me.CHUploadsSize = New System.Windows.Forms.ColumnHeader
        Me.TBUploads = New System.Windows.Forms.ToolBar
        Me.TBBUploadsClear = New System.Windows.Forms.ToolBarButton
        Me.SBSch = New System.Windows.Forms.StatusBar
        Me.SBPQueue = New System.Windows.Forms.StatusBarPanel
        Me.SBPFailures = New System.Windows.Forms.StatusBarPanel
        Me.SBPDownloads = New System.Windows.Forms.StatusBarPanel
        Me.SBPUploads = New System.Windows.Forms.StatusBarPanel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.TBScheduler1 = New System.Windows.Forms.ToolBar
        Me.TBBStartAll = New System.Windows.Forms.ToolBarButton
        Me.TBBEnableAll = New System.Windows.Forms.ToolBarButton
        Me.TBBDisableAll = New System.Windows.Forms.ToolBarButton
        Me.TBBSep7 = New System.Windows.Forms.ToolBarButton
        Me.TBBToggleMessageWnd = New System.Windows.Forms.ToolBarButton
        Me.FSWatch = New System.IO.FileSystemWatcher
        Me.CMSites = New System.Windows.Forms.ContextMenu
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenSchdulesFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveScheduleFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.IFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.QuickConnectToolBar = New System.Windows.Forms.ContextMenu
        Me.QuickConnectTlbBtn2 = New System.Windows.Forms.MenuItem
        Me.QuickPanel = New System.Windows.Forms.Panel
        Me.BtnQC = New System.Windows.Forms.Button
        Me.TxtPort = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TxtUsername = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtAddress = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.RebarWrapper1 = New RebarDotNet.RebarWrapper
        Me.BandWrapper2 = New RebarDotNet.BandWrapper
        Me.TBScheduler = New System.Windows.Forms.ToolBar
        Me.TBBConnect = New System.Windows.Forms.ToolBarButton
        Me.TBBDisconnect = New System.Windows.Forms.ToolBarButton
        Me.TBBSep5 = New System.Windows.Forms.ToolBarButton
        Me.TBBRefresh = New System.Windows.Forms.ToolBarButton
        Me.TBBSep6 = New System.Windows.Forms.ToolBarButton
        Me.TBBUpload = New System.Windows.Forms.ToolBarButton
        Me.TBBDownload = New System.Windows.Forms.ToolBarButton
        Me.TBBSep4 = New System.Windows.Forms.ToolBarButton
        Me.TBBDirectoryInfo = New System.Windows.Forms.ToolBarButton
        Me.TBBCompareDirs = New System.Windows.Forms.ToolBarButton
        Me.TBBServerInfo = New System.Windows.Forms.ToolBarButton
        Me.TBBSep8 = New System.Windows.Forms.ToolBarButton
        Me.TBBHelp = New System.Windows.Forms.ToolBarButton
        Me.BandWrapper3 = New RebarDotNet.BandWrapper
        Me.BandWrapper4 = New RebarDotNet.BandWrapper
        Me.LblConnection = New System.Windows.Forms.Label
        Me.LogTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PnlRemote.SuspendLayout()
        CType(Me.SBPRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBPRemoteSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InternetStatus1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InternetStatus2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRemoteTop.SuspendLayout()
        Me.PnlLocal.SuspendLayout()
        CType(Me.SBPLocal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBPLocalSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLocalTop.SuspendLayout()
        Me.PnlTabControls.SuspendLayout()
        Me.TCScheduler.SuspendLayout()
        Me.TPQueue.SuspendLayout()
        Me.PnlQueueAttempts.SuspendLayout()
        CType(Me.UPAttempts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TPThreads.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.UDThreads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TPFailures.SuspendLayout()
        Me.TpDownloads.SuspendLayout()
        Me.TpUploads.SuspendLayout()
        CType(Me.SBPQueue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBPFailures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBPDownloads, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBPUploads, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FSWatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.QuickPanel.SuspendLayout()
        Me.RebarWrapper1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ILToolbar
        '
        Me.ILToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILToolbar.ImageStream = CType(resources.GetObject("ILToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'TBBStart
        '
        Me.TBBStart.ImageIndex = 0
        Me.TBBStart.ToolTipText = "Start the selected schedule."
        '
        'TBBSep3
        '
        Me.TBBSep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBNew
        '
        Me.TBBNew.ImageIndex = 3
        Me.TBBNew.ToolTipText = "Add new schedule"
        '
        'TBBEdit
        '
        Me.TBBEdit.ImageIndex = 4
        Me.TBBEdit.ToolTipText = "Edit selected schedule"
        '
        'TBBDelete
        '
        Me.TBBDelete.ImageIndex = 5
        Me.TBBDelete.ToolTipText = "Delete selected schedule"
        '
        'LVScheduler
        '
        Me.LVScheduler.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHSite, Me.CHComments, Me.CHAction, Me.CHLocalFolder, Me.CHRemotefolder, Me.CHLogFile, Me.CHLastRunTime, Me.CHNextRunTime})
        Me.LVScheduler.Dock = System.Windows.Forms.DockStyle.Top
        Me.LVScheduler.FullRowSelect = True
        Me.LVScheduler.LargeImageList = Me.ILToolbar
        Me.LVScheduler.Location = New System.Drawing.Point(0, 183)
        Me.LVScheduler.MultiSelect = False
        Me.LVScheduler.Name = "LVScheduler"
        Me.LVScheduler.Size = New System.Drawing.Size(920, 121)
        Me.LVScheduler.SmallImageList = Me.ILToolbar
        Me.LVScheduler.TabIndex = 3
        Me.LVScheduler.View = System.Windows.Forms.View.Details
        '
        'CHSite
        '
        Me.CHSite.Text = "Site"
        Me.CHSite.Width = 84
        '
        'CHComments
        '
        Me.CHComments.Text = "Comments"
        Me.CHComments.Width = 103
        '
        'CHAction
        '
        Me.CHAction.Text = "Action"
        Me.CHAction.Width = 173
        '
        'CHLocalFolder
        '
        Me.CHLocalFolder.Text = "Local folder"
        Me.CHLocalFolder.Width = 120
        '
        'CHRemotefolder
        '
        Me.CHRemotefolder.Text = "Remote folder"
        Me.CHRemotefolder.Width = 120
        '
        'CHLogFile
        '
        Me.CHLogFile.Text = "TM Log File"
        Me.CHLogFile.Width = 0
        '
        'CHLastRunTime
        '
        Me.CHLastRunTime.Text = "Last run time"
        Me.CHLastRunTime.Width = 100
        '
        'CHNextRunTime
        '
        Me.CHNextRunTime.Text = "Next run time"
        Me.CHNextRunTime.Width = 100
        '
        'CHRemoteName
        '
        Me.CHRemoteName.Text = "Name"
        Me.CHRemoteName.Width = 180
        '
        'CHRemoteSize
        '
        Me.CHRemoteSize.Text = "Size"
        Me.CHRemoteSize.Width = 67
        '
        'CHRemoteDate
        '
        Me.CHRemoteDate.Text = "Date"
        Me.CHRemoteDate.Width = 106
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
        Me.PnlRemote.Controls.Add(Me.LvRemote)
        Me.PnlRemote.Controls.Add(Me.sbRemote)
        Me.PnlRemote.Controls.Add(Me.PanelRemoteTop)
        Me.PnlRemote.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlRemote.Location = New System.Drawing.Point(560, 308)
        Me.PnlRemote.Name = "PnlRemote"
        Me.PnlRemote.Size = New System.Drawing.Size(360, 221)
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
        Me.LvRemote.Size = New System.Drawing.Size(360, 163)
        Me.LvRemote.SmallImageList = Me.ILFiles
        Me.LvRemote.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvRemote.TabIndex = 0
        Me.LvRemote.TotalLoginRetries = 0
        Me.LvRemote.View = System.Windows.Forms.View.Details
        '
        'sbRemote
        '
        Me.sbRemote.Location = New System.Drawing.Point(0, 199)
        Me.sbRemote.Name = "sbRemote"
        Me.sbRemote.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBPRemote, Me.SBPRemoteSelected, Me.InternetStatus1, Me.InternetStatus2})
        Me.sbRemote.ShowPanels = True
        Me.sbRemote.Size = New System.Drawing.Size(360, 22)
        Me.sbRemote.SizingGrip = False
        Me.sbRemote.TabIndex = 4
        '
        'SBPRemote
        '
        Me.SBPRemote.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBPRemote.MinWidth = 0
        Me.SBPRemote.Width = 337
        '
        'SBPRemoteSelected
        '
        Me.SBPRemoteSelected.MinWidth = 0
        Me.SBPRemoteSelected.Width = 0
        '
        'InternetStatus1
        '
        Me.InternetStatus1.Icon = CType(resources.GetObject("InternetStatus1.Icon"), System.Drawing.Icon)
        Me.InternetStatus1.MinWidth = 0
        Me.InternetStatus1.ToolTipText = "Connected to internet"
        Me.InternetStatus1.Width = 23
        '
        'InternetStatus2
        '
        Me.InternetStatus2.Icon = CType(resources.GetObject("InternetStatus2.Icon"), System.Drawing.Icon)
        Me.InternetStatus2.MinWidth = 0
        Me.InternetStatus2.ToolTipText = "Not connected to internet"
        Me.InternetStatus2.Width = 0
        '
        'PanelRemoteTop
        '
        Me.PanelRemoteTop.BackColor = System.Drawing.SystemColors.Control
        Me.PanelRemoteTop.Controls.Add(Me.CmbRemote)
        Me.PanelRemoteTop.Controls.Add(Me.BtnRemote)
        Me.PanelRemoteTop.Controls.Add(Me.LblRemotetop)
        Me.PanelRemoteTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelRemoteTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelRemoteTop.Name = "PanelRemoteTop"
        Me.PanelRemoteTop.Size = New System.Drawing.Size(360, 20)
        Me.PanelRemoteTop.TabIndex = 2
        '
        'CmbRemote
        '
        Me.CmbRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CmbRemote.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbRemote.DropDownWidth = 255
        Me.CmbRemote.Enabled = False
        Me.CmbRemote.IntegralHeight = False
        Me.CmbRemote.Location = New System.Drawing.Point(26, 0)
        Me.CmbRemote.Name = "CmbRemote"
        Me.CmbRemote.Size = New System.Drawing.Size(334, 21)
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
        Me.LblRemotetop.BackColor = System.Drawing.SystemColors.Control
        Me.LblRemotetop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblRemotetop.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblRemotetop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRemotetop.ForeColor = System.Drawing.Color.Black
        Me.LblRemotetop.Location = New System.Drawing.Point(0, 0)
        Me.LblRemotetop.Name = "LblRemotetop"
        Me.LblRemotetop.Size = New System.Drawing.Size(360, 0)
        Me.LblRemotetop.TabIndex = 0
        Me.LblRemotetop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblRemotetop.Visible = False
        '
        'CMTransfer
        '
        Me.CMTransfer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIOpen, Me.MILocation, Me.MIExplore, Me.MISep3, Me.MIClearList})
        '
        'MIOpen
        '
        Me.MIOpen.ImageIndex = -1
        Me.MIOpen.ImageList = Nothing
        Me.MIOpen.Index = 0
        Me.MIOpen.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIOpen.OwnerDraw = True
        Me.MIOpen.Text = "Open"
        '
        'MILocation
        '
        Me.MILocation.ImageIndex = 10
        Me.MILocation.ImageList = Me.ILToolbar
        Me.MILocation.Index = 1
        Me.MILocation.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocation.OwnerDraw = True
        Me.MILocation.Text = "Goto file location"
        '
        'MIExplore
        '
        Me.MIExplore.ImageIndex = -1
        Me.MIExplore.ImageList = Nothing
        Me.MIExplore.Index = 2
        Me.MIExplore.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIExplore.OwnerDraw = True
        Me.MIExplore.Text = "Explore"
        '
        'MISep3
        '
        Me.MISep3.ImageIndex = -1
        Me.MISep3.ImageList = Nothing
        Me.MISep3.Index = 3
        Me.MISep3.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MISep3.OwnerDraw = True
        Me.MISep3.Text = "-"
        '
        'MIClearList
        '
        Me.MIClearList.ImageIndex = 11
        Me.MIClearList.ImageList = Me.ILToolbar
        Me.MIClearList.Index = 4
        Me.MIClearList.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIClearList.OwnerDraw = True
        Me.MIClearList.Text = "Clear list"
        '
        'ILScheduler
        '
        Me.ILScheduler.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILScheduler.ImageStream = CType(resources.GetObject("ILScheduler.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILScheduler.TransparentColor = System.Drawing.Color.Transparent
        '
        'SpltStatus
        '
        Me.SpltStatus.Location = New System.Drawing.Point(280, 308)
        Me.SpltStatus.Name = "SpltStatus"
        Me.SpltStatus.Size = New System.Drawing.Size(4, 221)
        Me.SpltStatus.TabIndex = 2
        Me.SpltStatus.TabStop = False
        '
        'SPLTScheduler
        '
        Me.SPLTScheduler.Dock = System.Windows.Forms.DockStyle.Top
        Me.SPLTScheduler.Location = New System.Drawing.Point(0, 304)
        Me.SPLTScheduler.Name = "SPLTScheduler"
        Me.SPLTScheduler.Size = New System.Drawing.Size(920, 4)
        Me.SPLTScheduler.TabIndex = 3
        Me.SPLTScheduler.TabStop = False
        '
        'RFTSvrMsg
        '
        Me.RFTSvrMsg.BackColor = System.Drawing.Color.White
        Me.RFTSvrMsg.Dock = System.Windows.Forms.DockStyle.Top
        Me.RFTSvrMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RFTSvrMsg.HideSelection = False
        Me.RFTSvrMsg.Location = New System.Drawing.Point(0, 58)
        Me.RFTSvrMsg.Name = "RFTSvrMsg"
        Me.RFTSvrMsg.ReadOnly = True
        Me.RFTSvrMsg.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RFTSvrMsg.Size = New System.Drawing.Size(920, 94)
        Me.RFTSvrMsg.TabIndex = 2
        Me.RFTSvrMsg.TabStop = False
        Me.RFTSvrMsg.Text = ""
        Me.RFTSvrMsg.WordWrap = False
        '
        'SpltSchedular1
        '
        Me.SpltSchedular1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SpltSchedular1.Location = New System.Drawing.Point(0, 152)
        Me.SpltSchedular1.MinSize = 0
        Me.SpltSchedular1.Name = "SpltSchedular1"
        Me.SpltSchedular1.Size = New System.Drawing.Size(920, 3)
        Me.SpltSchedular1.TabIndex = 5
        Me.SpltSchedular1.TabStop = False
        '
        'MMScheduler
        '
        Me.MMScheduler.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIFile, Me.MILocal, Me.MIRemote, Me.MISchedule, Me.MIHelp})
        '
        'MIFile
        '
        Me.MIFile.ImageIndex = -1
        Me.MIFile.ImageList = Nothing
        Me.MIFile.Index = 0
        Me.MIFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIConnect, Me.MIDisconnect, Me.MIFileSep, Me.MIOptions, Me.MIShutdown})
        Me.MIFile.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIFile.OwnerDraw = True
        Me.MIFile.Text = "&File"
        '
        'MIConnect
        '
        Me.MIConnect.ImageIndex = 14
        Me.MIConnect.ImageList = Me.ILToolbar
        Me.MIConnect.Index = 0
        Me.MIConnect.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIConnect.OwnerDraw = True
        Me.MIConnect.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.MIConnect.Text = "Site Manager"
        '
        'MIDisconnect
        '
        Me.MIDisconnect.ImageIndex = 1
        Me.MIDisconnect.ImageList = Me.ILToolbar
        Me.MIDisconnect.Index = 1
        Me.MIDisconnect.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIDisconnect.OwnerDraw = True
        Me.MIDisconnect.Text = "Disconnect"
        '
        'MIFileSep
        '
        Me.MIFileSep.ImageIndex = -1
        Me.MIFileSep.ImageList = Nothing
        Me.MIFileSep.Index = 2
        Me.MIFileSep.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIFileSep.OwnerDraw = True
        Me.MIFileSep.Text = "-"
        '
        'MIOptions
        '
        Me.MIOptions.ImageIndex = -1
        Me.MIOptions.ImageList = Nothing
        Me.MIOptions.Index = 3
        Me.MIOptions.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIOptions.OwnerDraw = True
        Me.MIOptions.Text = "Options"
        '
        'MIShutdown
        '
        Me.MIShutdown.ImageIndex = 7
        Me.MIShutdown.ImageList = Me.ILToolbar
        Me.MIShutdown.Index = 4
        Me.MIShutdown.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIShutdown.OwnerDraw = True
        Me.MIShutdown.Text = "Exit"
        '
        'MILocal
        '
        Me.MILocal.ImageIndex = -1
        Me.MILocal.ImageList = Nothing
        Me.MILocal.Index = 1
        Me.MILocal.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocal.OwnerDraw = True
        Me.MILocal.Text = "&Local"
        '
        'MIRemote
        '
        Me.MIRemote.ImageIndex = -1
        Me.MIRemote.ImageList = Nothing
        Me.MIRemote.Index = 2
        Me.MIRemote.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIRemoteDownload, Me.MISep, Me.MIRemoteCreateDirectory, Me.MIRemoteRename, Me.MIRemoteDelete, Me.MIMove, Me.MIRemoteRefreshDirectory, Me.MIRemoteSep1, Me.MIRemoteSchedule, Me.MIRemoteCopyPath, Me.MIRemoteSep2, Me.MIRemoteSnapshot, Me.MIRemoteDownloadNew})
        Me.MIRemote.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemote.OwnerDraw = True
        Me.MIRemote.Text = "&Remote"
        '
        'MIRemoteDownload
        '
        Me.MIRemoteDownload.ImageIndex = -1
        Me.MIRemoteDownload.ImageList = Me.ILMenuImages
        Me.MIRemoteDownload.Index = 0
        Me.MIRemoteDownload.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteDownload.OwnerDraw = True
        Me.MIRemoteDownload.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.MIRemoteDownload.Text = "Download"
        '
        'ILMenuImages
        '
        Me.ILMenuImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ILMenuImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILMenuImages.ImageStream = CType(resources.GetObject("ILMenuImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILMenuImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'MISep
        '
        Me.MISep.ImageIndex = -1
        Me.MISep.ImageList = Nothing
        Me.MISep.Index = 1
        Me.MISep.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MISep.OwnerDraw = True
        Me.MISep.Text = "-"
        '
        'MIRemoteCreateDirectory
        '
        Me.MIRemoteCreateDirectory.ImageIndex = 4
        Me.MIRemoteCreateDirectory.ImageList = Me.ILMenuImages
        Me.MIRemoteCreateDirectory.Index = 2
        Me.MIRemoteCreateDirectory.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteCreateDirectory.OwnerDraw = True
        Me.MIRemoteCreateDirectory.Text = "Create Directory"
        '
        'MIRemoteRename
        '
        Me.MIRemoteRename.ImageIndex = -1
        Me.MIRemoteRename.ImageList = Nothing
        Me.MIRemoteRename.Index = 3
        Me.MIRemoteRename.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteRename.OwnerDraw = True
        Me.MIRemoteRename.Text = "Rename"
        '
        'MIRemoteDelete
        '
        Me.MIRemoteDelete.ImageIndex = 8
        Me.MIRemoteDelete.ImageList = Me.ILMenuImages
        Me.MIRemoteDelete.Index = 4
        Me.MIRemoteDelete.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteDelete.OwnerDraw = True
        Me.MIRemoteDelete.Text = "Delete"
        '
        'MIMove
        '
        Me.MIMove.ImageIndex = -1
        Me.MIMove.ImageList = Nothing
        Me.MIMove.Index = 5
        Me.MIMove.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIMove.OwnerDraw = True
        Me.MIMove.Text = "Move to parent directory"
        '
        'MIRemoteRefreshDirectory
        '
        Me.MIRemoteRefreshDirectory.ImageIndex = 5
        Me.MIRemoteRefreshDirectory.ImageList = Me.ILMenuImages
        Me.MIRemoteRefreshDirectory.Index = 6
        Me.MIRemoteRefreshDirectory.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteRefreshDirectory.OwnerDraw = True
        Me.MIRemoteRefreshDirectory.Text = "Refresh"
        '
        'MIRemoteSep1
        '
        Me.MIRemoteSep1.ImageIndex = -1
        Me.MIRemoteSep1.ImageList = Nothing
        Me.MIRemoteSep1.Index = 7
        Me.MIRemoteSep1.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteSep1.OwnerDraw = True
        Me.MIRemoteSep1.Text = "-"
        '
        'MIRemoteSchedule
        '
        Me.MIRemoteSchedule.ImageIndex = -1
        Me.MIRemoteSchedule.ImageList = Nothing
        Me.MIRemoteSchedule.Index = 8
        Me.MIRemoteSchedule.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteSchedule.OwnerDraw = True
        Me.MIRemoteSchedule.Text = "Schedule"
        '
        'MIRemoteCopyPath
        '
        Me.MIRemoteCopyPath.ImageIndex = -1
        Me.MIRemoteCopyPath.ImageList = Nothing
        Me.MIRemoteCopyPath.Index = 9
        Me.MIRemoteCopyPath.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteCopyPath.OwnerDraw = True
        Me.MIRemoteCopyPath.Text = "Copy Path"
        '
        'MIRemoteSep2
        '
        Me.MIRemoteSep2.ImageIndex = -1
        Me.MIRemoteSep2.ImageList = Nothing
        Me.MIRemoteSep2.Index = 10
        Me.MIRemoteSep2.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteSep2.OwnerDraw = True
        Me.MIRemoteSep2.Text = "-"
        '
        'MIRemoteSnapshot
        '
        Me.MIRemoteSnapshot.ImageIndex = 13
        Me.MIRemoteSnapshot.ImageList = Me.ILMenuImages
        Me.MIRemoteSnapshot.Index = 11
        Me.MIRemoteSnapshot.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteSnapshot.OwnerDraw = True
        Me.MIRemoteSnapshot.Text = "Get Snaps&hot"
        '
        'MIRemoteDownloadNew
        '
        Me.MIRemoteDownloadNew.ImageIndex = 14
        Me.MIRemoteDownloadNew.ImageList = Me.ILMenuImages
        Me.MIRemoteDownloadNew.Index = 12
        Me.MIRemoteDownloadNew.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIRemoteDownloadNew.OwnerDraw = True
        Me.MIRemoteDownloadNew.Text = "Download new files using snapshot"
        '
        'MISchedule
        '
        Me.MISchedule.ImageIndex = -1
        Me.MISchedule.ImageList = Nothing
        Me.MISchedule.Index = 3
        Me.MISchedule.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIStart, Me.MISep1, Me.MINew, Me.MIEdit, Me.MIDelete, Me.MISep2, Me.MIClone, Me.MISep4, Me.MIImportSch, Me.MIExportSch})
        Me.MISchedule.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MISchedule.OwnerDraw = True
        Me.MISchedule.Text = "&Schedule"
        '
        'MIStart
        '
        Me.MIStart.ImageIndex = 0
        Me.MIStart.ImageList = Me.ILToolbar
        Me.MIStart.Index = 0
        Me.MIStart.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIStart.OwnerDraw = True
        Me.MIStart.Text = "Start"
        '
        'MISep1
        '
        Me.MISep1.ImageIndex = -1
        Me.MISep1.ImageList = Nothing
        Me.MISep1.Index = 1
        Me.MISep1.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MISep1.OwnerDraw = True
        Me.MISep1.Text = "-"
        '
        'MINew
        '
        Me.MINew.ImageIndex = 3
        Me.MINew.ImageList = Me.ILToolbar
        Me.MINew.Index = 2
        Me.MINew.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MINew.OwnerDraw = True
        Me.MINew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.MINew.Text = "New"
        '
        'MIEdit
        '
        Me.MIEdit.ImageIndex = 4
        Me.MIEdit.ImageList = Me.ILToolbar
        Me.MIEdit.Index = 3
        Me.MIEdit.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIEdit.OwnerDraw = True
        Me.MIEdit.Shortcut = System.Windows.Forms.Shortcut.AltF2
        Me.MIEdit.Text = "Edit"
        '
        'MIDelete
        '
        Me.MIDelete.ImageIndex = 5
        Me.MIDelete.ImageList = Me.ILToolbar
        Me.MIDelete.Index = 4
        Me.MIDelete.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIDelete.OwnerDraw = True
        Me.MIDelete.Text = "Delete"
        '
        'MISep2
        '
        Me.MISep2.ImageIndex = -1
        Me.MISep2.ImageList = Nothing
        Me.MISep2.Index = 5
        Me.MISep2.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MISep2.OwnerDraw = True
        Me.MISep2.Text = "-"
        '
        'MIClone
        '
        Me.MIClone.ImageIndex = -1
        Me.MIClone.ImageList = Nothing
        Me.MIClone.Index = 6
        Me.MIClone.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIClone.OwnerDraw = True
        Me.MIClone.Text = "Clone"
        '
        'MISep4
        '
        Me.MISep4.ImageIndex = -1
        Me.MISep4.ImageList = Nothing
        Me.MISep4.Index = 7
        Me.MISep4.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MISep4.OwnerDraw = True
        Me.MISep4.Text = "-"
        '
        'MIImportSch
        '
        Me.MIImportSch.ImageIndex = -1
        Me.MIImportSch.ImageList = Nothing
        Me.MIImportSch.Index = 8
        Me.MIImportSch.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIImportSch.OwnerDraw = True
        Me.MIImportSch.Text = "Import"
        '
        'MIExportSch
        '
        Me.MIExportSch.ImageIndex = -1
        Me.MIExportSch.ImageList = Nothing
        Me.MIExportSch.Index = 9
        Me.MIExportSch.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIExportSch.OwnerDraw = True
        Me.MIExportSch.Text = "Export"
        '
        'MIHelp
        '
        Me.MIHelp.ImageIndex = -1
        Me.MIHelp.ImageList = Nothing
        Me.MIHelp.Index = 4
        Me.MIHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIContents, Me.MISupport, Me.MIAbout})
        Me.MIHelp.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIHelp.OwnerDraw = True
        Me.MIHelp.Text = "Help"
        '
        'MIContents
        '
        Me.MIContents.ImageIndex = 20
        Me.MIContents.ImageList = Me.ILToolbar
        Me.MIContents.Index = 0
        Me.MIContents.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIContents.OwnerDraw = True
        Me.MIContents.Text = "Contents"
        '
        'MISupport
        '
        Me.MISupport.ImageIndex = -1
        Me.MISupport.ImageList = Nothing
        Me.MISupport.Index = 1
        Me.MISupport.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MISupport.OwnerDraw = True
        Me.MISupport.Text = "Support"
        '
        'MIAbout
        '
        Me.MIAbout.ImageIndex = -1
        Me.MIAbout.ImageList = Nothing
        Me.MIAbout.Index = 2
        Me.MIAbout.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIAbout.OwnerDraw = True
        Me.MIAbout.Text = "About MELDEMEX"
        '
        'MICopyFile
        '
        Me.MICopyFile.ImageIndex = -1
        Me.MICopyFile.ImageList = Me.ILToolbar
        Me.MICopyFile.Index = -1
        Me.MICopyFile.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MICopyFile.OwnerDraw = True
        Me.MICopyFile.Text = "Copy"
        '
        'MIPasteFile
        '
        Me.MIPasteFile.ImageIndex = -1
        Me.MIPasteFile.ImageList = Me.ILToolbar
        Me.MIPasteFile.Index = -1
        Me.MIPasteFile.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIPasteFile.OwnerDraw = True
        Me.MIPasteFile.Text = "Paste"
        '
        'MILocalUpload
        '
        Me.MILocalUpload.ImageIndex = 3
        Me.MILocalUpload.ImageList = Me.ILMenuImages
        Me.MILocalUpload.Index = -1
        Me.MILocalUpload.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalUpload.OwnerDraw = True
        Me.MILocalUpload.Text = "&Upload selected files"
        '
        'MILocalSep1
        '
        Me.MILocalSep1.ImageIndex = -1
        Me.MILocalSep1.ImageList = Nothing
        Me.MILocalSep1.Index = -1
        Me.MILocalSep1.MergeOrder = 1
        Me.MILocalSep1.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalSep1.OwnerDraw = True
        Me.MILocalSep1.Text = "-"
        '
        'MILocalDelete
        '
        Me.MILocalDelete.ImageIndex = 8
        Me.MILocalDelete.ImageList = Me.ILMenuImages
        Me.MILocalDelete.Index = -1
        Me.MILocalDelete.MergeOrder = 2
        Me.MILocalDelete.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalDelete.OwnerDraw = True
        Me.MILocalDelete.Text = "&Delete selected files"
        '
        'MILocalCreateDirectory
        '
        Me.MILocalCreateDirectory.ImageIndex = 4
        Me.MILocalCreateDirectory.ImageList = Me.ILMenuImages
        Me.MILocalCreateDirectory.Index = -1
        Me.MILocalCreateDirectory.MergeOrder = 3
        Me.MILocalCreateDirectory.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalCreateDirectory.OwnerDraw = True
        Me.MILocalCreateDirectory.Text = "&Create directory"
        '
        'MILocalRename
        '
        Me.MILocalRename.ImageIndex = -1
        Me.MILocalRename.ImageList = Nothing
        Me.MILocalRename.Index = -1
        Me.MILocalRename.MergeOrder = 4
        Me.MILocalRename.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalRename.OwnerDraw = True
        Me.MILocalRename.Text = "&Rename File/Directory"
        '
        'MILocalRefresh
        '
        Me.MILocalRefresh.ImageIndex = 5
        Me.MILocalRefresh.ImageList = Me.ILMenuImages
        Me.MILocalRefresh.Index = -1
        Me.MILocalRefresh.MergeOrder = 5
        Me.MILocalRefresh.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalRefresh.OwnerDraw = True
        Me.MILocalRefresh.Text = "Re&fresh"
        '
        'MILocalSep2
        '
        Me.MILocalSep2.ImageIndex = -1
        Me.MILocalSep2.ImageList = Nothing
        Me.MILocalSep2.Index = -1
        Me.MILocalSep2.MergeOrder = 6
        Me.MILocalSep2.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalSep2.OwnerDraw = True
        Me.MILocalSep2.Text = "-"
        '
        'MIOpenSelected
        '
        Me.MIOpenSelected.ImageIndex = 6
        Me.MIOpenSelected.ImageList = Me.ILMenuImages
        Me.MIOpenSelected.Index = -1
        Me.MIOpenSelected.MergeOrder = 7
        Me.MIOpenSelected.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIOpenSelected.OwnerDraw = True
        Me.MIOpenSelected.Text = "Open &selected directory/file"
        '
        'MIExploreCurDir
        '
        Me.MIExploreCurDir.ImageIndex = -1
        Me.MIExploreCurDir.ImageList = Nothing
        Me.MIExploreCurDir.Index = -1
        Me.MIExploreCurDir.MergeOrder = 8
        Me.MIExploreCurDir.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIExploreCurDir.OwnerDraw = True
        Me.MIExploreCurDir.Text = "Current directory in &explorer"
        '
        'MIExploreCurDrv
        '
        Me.MIExploreCurDrv.ImageIndex = -1
        Me.MIExploreCurDrv.ImageList = Nothing
        Me.MIExploreCurDrv.Index = -1
        Me.MIExploreCurDrv.MergeOrder = 9
        Me.MIExploreCurDrv.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIExploreCurDrv.OwnerDraw = True
        Me.MIExploreCurDrv.Text = "Current &drive in explorer"
        '
        'MILocalSchedule
        '
        Me.MILocalSchedule.ImageIndex = -1
        Me.MILocalSchedule.ImageList = Nothing
        Me.MILocalSchedule.Index = -1
        Me.MILocalSchedule.MergeOrder = 9
        Me.MILocalSchedule.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalSchedule.OwnerDraw = True
        Me.MILocalSchedule.Text = "&Schedule"
        '
        'MILocalCopyPath
        '
        Me.MILocalCopyPath.ImageIndex = -1
        Me.MILocalCopyPath.ImageList = Nothing
        Me.MILocalCopyPath.Index = -1
        Me.MILocalCopyPath.MergeOrder = 9
        Me.MILocalCopyPath.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalCopyPath.OwnerDraw = True
        Me.MILocalCopyPath.Text = "&Copy Path"
        '
        'MILocalEncrypt
        '
        Me.MILocalEncrypt.ImageIndex = -1
        Me.MILocalEncrypt.ImageList = Nothing
        Me.MILocalEncrypt.Index = -1
        Me.MILocalEncrypt.MergeOrder = 9
        Me.MILocalEncrypt.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalEncrypt.OwnerDraw = True
        Me.MILocalEncrypt.Text = "&Encrypt"
        '
        'MILocalDecrypt
        '
        Me.MILocalDecrypt.ImageIndex = -1
        Me.MILocalDecrypt.ImageList = Nothing
        Me.MILocalDecrypt.Index = -1
        Me.MILocalDecrypt.MergeOrder = 9
        Me.MILocalDecrypt.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalDecrypt.OwnerDraw = True
        Me.MILocalDecrypt.Text = "&Decrypt"
        '
        'MILocalsep3
        '
        Me.MILocalsep3.ImageIndex = -1
        Me.MILocalsep3.ImageList = Nothing
        Me.MILocalsep3.Index = -1
        Me.MILocalsep3.MergeOrder = 9
        Me.MILocalsep3.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MILocalsep3.OwnerDraw = True
        Me.MILocalsep3.Text = "-"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 6
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.ImageIndex = 7
        '
        'NIScheduler
        '
        Me.NIScheduler.ContextMenu = Me.CMNotifyIcon
        Me.NIScheduler.Icon = CType(resources.GetObject("NIScheduler.Icon"), System.Drawing.Icon)
        Me.NIScheduler.Text = "Core FtpScheduler"
        '
        'CMNotifyIcon
        '
        Me.CMNotifyIcon.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIUploadsPopUp, Me.MIDownloadsPopUp, Me.MIFailuresPopUp, Me.MIRunningPopUp, Me.MIPendingPopUp, Me.MenuItem1, Me.MIShowMe, Me.MiNIShutDown})
        '
        'MIUploadsPopUp
        '
        Me.MIUploadsPopUp.Index = 0
        Me.MIUploadsPopUp.Text = "Uploads:0"
        '
        'MIDownloadsPopUp
        '
        Me.MIDownloadsPopUp.Index = 1
        Me.MIDownloadsPopUp.Text = "Downloads:0"
        '
        'MIFailuresPopUp
        '
        Me.MIFailuresPopUp.Index = 2
        Me.MIFailuresPopUp.Text = "Failures:0"
        '
        'MIRunningPopUp
        '
        Me.MIRunningPopUp.Index = 3
        Me.MIRunningPopUp.Text = "Running:0"
        '
        'MIPendingPopUp
        '
        Me.MIPendingPopUp.Index = 4
        Me.MIPendingPopUp.Text = "Queue:0"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'MIShowMe
        '
        Me.MIShowMe.Index = 6
        Me.MIShowMe.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MIShowMe.Text = "Show MELDEMEX"
        '
        'MiNIShutDown
        '
        Me.MiNIShutDown.Index = 7
        Me.MiNIShutDown.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.MiNIShutDown.Text = "Exit MELDEMEX"
        '
        'SaveQueueFileDialog
        '
        Me.SaveQueueFileDialog.FileName = "doc1"
        '
        'PnlLocal
        '
        Me.PnlLocal.Controls.Add(Me.LvLocal)
        Me.PnlLocal.Controls.Add(Me.SBLocal)
        Me.PnlLocal.Controls.Add(Me.PanelLocalTop)
        Me.PnlLocal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlLocal.Location = New System.Drawing.Point(284, 308)
        Me.PnlLocal.Name = "PnlLocal"
        Me.PnlLocal.Size = New System.Drawing.Size(272, 221)
        Me.PnlLocal.TabIndex = 4
        '
        'LvLocal
        '
        Me.LvLocal.AllowDrop = True
        Me.LvLocal.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHLocalName, Me.CHLocalSize, Me.CHLocalDate})
        Me.LvLocal.ContextMenu = Me.CMLocal
        Me.LvLocal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvLocal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LvLocal.FullRowSelect = True
        Me.LvLocal.HideSelection = False
        Me.LvLocal.LabelEdit = True
        Me.LvLocal.LargeImageList = Me.ILImageFiles
        Me.LvLocal.Location = New System.Drawing.Point(0, 20)
        Me.LvLocal.Name = "LvLocal"
        Me.LvLocal.Size = New System.Drawing.Size(272, 179)
        Me.LvLocal.SmallImageList = Me.ILImageFiles
        Me.LvLocal.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvLocal.TabIndex = 0
        Me.LvLocal.View = System.Windows.Forms.View.Details
        '
        'CHLocalName
        '
        Me.CHLocalName.Text = "Name"
        Me.CHLocalName.Width = 149
        '
        'CHLocalSize
        '
        Me.CHLocalSize.Text = "Size"
        Me.CHLocalSize.Width = 64
        '
        'CHLocalDate
        '
        Me.CHLocalDate.Text = "Date"
        Me.CHLocalDate.Width = 104
        '
        'ILImageFiles
        '
        Me.ILImageFiles.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILImageFiles.ImageStream = CType(resources.GetObject("ILImageFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILImageFiles.TransparentColor = System.Drawing.Color.Transparent
        '
        'SBLocal
        '
        Me.SBLocal.Location = New System.Drawing.Point(0, 199)
        Me.SBLocal.Name = "SBLocal"
        Me.SBLocal.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBPLocal, Me.SBPLocalSelected})
        Me.SBLocal.ShowPanels = True
        Me.SBLocal.Size = New System.Drawing.Size(272, 22)
        Me.SBLocal.SizingGrip = False
        Me.SBLocal.TabIndex = 5
        '
        'SBPLocal
        '
        Me.SBPLocal.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBPLocal.MinWidth = 0
        Me.SBPLocal.Width = 272
        '
        'SBPLocalSelected
        '
        Me.SBPLocalSelected.MinWidth = 0
        Me.SBPLocalSelected.Width = 0
        '
        'PanelLocalTop
        '
        Me.PanelLocalTop.Controls.Add(Me.CmbLocal)
        Me.PanelLocalTop.Controls.Add(Me.BtnLocalFolderup)
        Me.PanelLocalTop.Controls.Add(Me.LblLocalTop)
        Me.PanelLocalTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLocalTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelLocalTop.Name = "PanelLocalTop"
        Me.PanelLocalTop.Size = New System.Drawing.Size(272, 20)
        Me.PanelLocalTop.TabIndex = 1
        '
        'CmbLocal
        '
        Me.CmbLocal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CmbLocal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLocal.DropDownWidth = 1
        Me.CmbLocal.IntegralHeight = False
        Me.CmbLocal.Location = New System.Drawing.Point(26, 0)
        Me.CmbLocal.MaxDropDownItems = 100
        Me.CmbLocal.Name = "CmbLocal"
        Me.CmbLocal.Size = New System.Drawing.Size(246, 21)
        Me.CmbLocal.TabIndex = 1
        '
        'BtnLocalFolderup
        '
        Me.BtnLocalFolderup.BackColor = System.Drawing.SystemColors.Control
        Me.BtnLocalFolderup.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnLocalFolderup.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.BtnLocalFolderup.ImageIndex = 0
        Me.BtnLocalFolderup.ImageList = Me.ILFiles
        Me.BtnLocalFolderup.Location = New System.Drawing.Point(0, 0)
        Me.BtnLocalFolderup.Name = "BtnLocalFolderup"
        Me.BtnLocalFolderup.Size = New System.Drawing.Size(26, 20)
        Me.BtnLocalFolderup.TabIndex = 0
        Me.BtnLocalFolderup.TabStop = False
        '
        'LblLocalTop
        '
        Me.LblLocalTop.BackColor = System.Drawing.Color.DarkBlue
        Me.LblLocalTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblLocalTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblLocalTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLocalTop.ForeColor = System.Drawing.Color.White
        Me.LblLocalTop.Location = New System.Drawing.Point(0, 0)
        Me.LblLocalTop.Name = "LblLocalTop"
        Me.LblLocalTop.Size = New System.Drawing.Size(272, 0)
        Me.LblLocalTop.TabIndex = 2
        Me.LblLocalTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblLocalTop.Visible = False
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(556, 308)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 221)
        Me.Splitter1.TabIndex = 13
        Me.Splitter1.TabStop = False
        '
        'PnlTabControls
        '
        Me.PnlTabControls.Controls.Add(Me.TCScheduler)
        Me.PnlTabControls.Controls.Add(Me.SBSch)
        Me.PnlTabControls.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlTabControls.Location = New System.Drawing.Point(0, 308)
        Me.PnlTabControls.Name = "PnlTabControls"
        Me.PnlTabControls.Size = New System.Drawing.Size(280, 221)
        Me.PnlTabControls.TabIndex = 6
        '
        'TCScheduler
        '
        Me.TCScheduler.Controls.Add(Me.TPQueue)
        Me.TCScheduler.Controls.Add(Me.TPThreads)
        Me.TCScheduler.Controls.Add(Me.TPFailures)
        Me.TCScheduler.Controls.Add(Me.TpDownloads)
        Me.TCScheduler.Controls.Add(Me.TpUploads)
        Me.TCScheduler.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TCScheduler.Location = New System.Drawing.Point(0, 0)
        Me.TCScheduler.Name = "TCScheduler"
        Me.TCScheduler.SelectedIndex = 0
        Me.TCScheduler.Size = New System.Drawing.Size(280, 199)
        Me.TCScheduler.TabIndex = 0
        '
        'TPQueue
        '
        Me.TPQueue.Controls.Add(Me.LVQueue)
        Me.TPQueue.Controls.Add(Me.PnlQueueAttempts)
        Me.TPQueue.Controls.Add(Me.TBQueue)
        Me.TPQueue.Location = New System.Drawing.Point(4, 22)
        Me.TPQueue.Name = "TPQueue"
        Me.TPQueue.Size = New System.Drawing.Size(272, 173)
        Me.TPQueue.TabIndex = 0
        Me.TPQueue.Text = "Queue"
        '
        'LVQueue
        '
        Me.LVQueue.AllowDrop = True
        Me.LVQueue.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHQueueSite, Me.CHQueueLocal, Me.CHQueueRemote, Me.CHSize})
        Me.LVQueue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVQueue.FullRowSelect = True
        Me.LVQueue.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVQueue.LargeImageList = Me.ILScheduler
        Me.LVQueue.Location = New System.Drawing.Point(0, 59)
        Me.LVQueue.Name = "LVQueue"
        Me.LVQueue.Size = New System.Drawing.Size(272, 114)
        Me.LVQueue.SmallImageList = Me.ILScheduler
        Me.LVQueue.TabIndex = 1
        Me.LVQueue.View = System.Windows.Forms.View.Details
        '
        'CHQueueSite
        '
        Me.CHQueueSite.Text = "Site"
        '
        'CHQueueLocal
        '
        Me.CHQueueLocal.Text = "Local"
        '
        'CHQueueRemote
        '
        Me.CHQueueRemote.Text = "Remote"
        '
        'CHSize
        '
        Me.CHSize.Text = "Size"
        '
        'PnlQueueAttempts
        '
        Me.PnlQueueAttempts.Controls.Add(Me.LblAttempts)
        Me.PnlQueueAttempts.Controls.Add(Me.UPAttempts)
        Me.PnlQueueAttempts.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlQueueAttempts.Location = New System.Drawing.Point(0, 26)
        Me.PnlQueueAttempts.Name = "PnlQueueAttempts"
        Me.PnlQueueAttempts.Size = New System.Drawing.Size(272, 33)
        Me.PnlQueueAttempts.TabIndex = 0
        '
        'LblAttempts
        '
        Me.LblAttempts.AutoSize = True
        Me.LblAttempts.Location = New System.Drawing.Point(63, 11)
        Me.LblAttempts.Name = "LblAttempts"
        Me.LblAttempts.Size = New System.Drawing.Size(73, 16)
        Me.LblAttempts.TabIndex = 1
        Me.LblAttempts.Text = "Max Attempts"
        '
        'UPAttempts
        '
        Me.UPAttempts.Location = New System.Drawing.Point(7, 7)
        Me.UPAttempts.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.UPAttempts.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UPAttempts.Name = "UPAttempts"
        Me.UPAttempts.ReadOnly = True
        Me.UPAttempts.Size = New System.Drawing.Size(49, 20)
        Me.UPAttempts.TabIndex = 0
        Me.UPAttempts.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.UPAttempts.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TBQueue
        '
        Me.TBQueue.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBQueue.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBBIdle, Me.TBBSep1, Me.TBBClear, Me.TBBSep2, Me.TBBSaveQueue, Me.TBBLoadQueue})
        Me.TBQueue.Divider = False
        Me.TBQueue.DropDownArrows = True
        Me.TBQueue.ImageList = Me.ILToolbar
        Me.TBQueue.Location = New System.Drawing.Point(0, 0)
        Me.TBQueue.Name = "TBQueue"
        Me.TBQueue.ShowToolTips = True
        Me.TBQueue.Size = New System.Drawing.Size(272, 26)
        Me.TBQueue.TabIndex = 0
        Me.TBQueue.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBBIdle
        '
        Me.TBBIdle.ImageIndex = 6
        Me.TBBIdle.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.TBBIdle.ToolTipText = "Suspend queue process"
        '
        'TBBSep1
        '
        Me.TBBSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBClear
        '
        Me.TBBClear.ImageIndex = 11
        Me.TBBClear.ToolTipText = "Clear queue"
        '
        'TBBSep2
        '
        Me.TBBSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBSaveQueue
        '
        Me.TBBSaveQueue.ImageIndex = 12
        Me.TBBSaveQueue.ToolTipText = "Save queue"
        '
        'TBBLoadQueue
        '
        Me.TBBLoadQueue.ImageIndex = 13
        Me.TBBLoadQueue.ToolTipText = "Load queue"
        '
        'TPThreads
        '
        Me.TPThreads.Controls.Add(Me.PnlThread)
        Me.TPThreads.Controls.Add(Me.Panel1)
        Me.TPThreads.Location = New System.Drawing.Point(4, 22)
        Me.TPThreads.Name = "TPThreads"
        Me.TPThreads.Size = New System.Drawing.Size(272, 173)
        Me.TPThreads.TabIndex = 1
        Me.TPThreads.Text = "Threads"
        Me.TPThreads.Visible = False
        '
        'PnlThread
        '
        Me.PnlThread.AutoScroll = True
        Me.PnlThread.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlThread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlThread.Location = New System.Drawing.Point(0, 64)
        Me.PnlThread.Name = "PnlThread"
        Me.PnlThread.Size = New System.Drawing.Size(272, 109)
        Me.PnlThread.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.LblThreadsStatus)
        Me.Panel1.Controls.Add(Me.UDThreads)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(272, 64)
        Me.Panel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(66, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "(Max threads)"
        '
        'LblThreadsStatus
        '
        Me.LblThreadsStatus.BackColor = System.Drawing.SystemColors.Control
        Me.LblThreadsStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LblThreadsStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblThreadsStatus.Location = New System.Drawing.Point(0, 32)
        Me.LblThreadsStatus.Name = "LblThreadsStatus"
        Me.LblThreadsStatus.Size = New System.Drawing.Size(272, 32)
        Me.LblThreadsStatus.TabIndex = 4
        Me.LblThreadsStatus.Text = "0 Threads running, total transfer speed is 0 kb/s"
        '
        'UDThreads
        '
        Me.UDThreads.Location = New System.Drawing.Point(9, 5)
        Me.UDThreads.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.UDThreads.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UDThreads.Name = "UDThreads"
        Me.UDThreads.ReadOnly = True
        Me.UDThreads.Size = New System.Drawing.Size(47, 20)
        Me.UDThreads.TabIndex = 2
        Me.UDThreads.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.UDThreads.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.UDThreads.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TPFailures
        '
        Me.TPFailures.Controls.Add(Me.LvFailures)
        Me.TPFailures.Controls.Add(Me.TBFailures)
        Me.TPFailures.Location = New System.Drawing.Point(4, 22)
        Me.TPFailures.Name = "TPFailures"
        Me.TPFailures.Size = New System.Drawing.Size(272, 173)
        Me.TPFailures.TabIndex = 2
        Me.TPFailures.Text = "Failures"
        Me.TPFailures.Visible = False
        '
        'LvFailures
        '
        Me.LvFailures.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.LvFailures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvFailures.FullRowSelect = True
        Me.LvFailures.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LvFailures.LargeImageList = Me.ILScheduler
        Me.LvFailures.Location = New System.Drawing.Point(0, 26)
        Me.LvFailures.Name = "LvFailures"
        Me.LvFailures.Size = New System.Drawing.Size(272, 147)
        Me.LvFailures.SmallImageList = Me.ILScheduler
        Me.LvFailures.TabIndex = 2
        Me.LvFailures.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Site"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Local"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Remote"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Size"
        '
        'TBFailures
        '
        Me.TBFailures.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBFailures.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBBResubmit, Me.ToolBarButton5, Me.TBBClear1})
        Me.TBFailures.Divider = False
        Me.TBFailures.DropDownArrows = True
        Me.TBFailures.ImageList = Me.ILToolbar
        Me.TBFailures.Location = New System.Drawing.Point(0, 0)
        Me.TBFailures.Name = "TBFailures"
        Me.TBFailures.ShowToolTips = True
        Me.TBFailures.Size = New System.Drawing.Size(272, 26)
        Me.TBFailures.TabIndex = 3
        Me.TBFailures.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBBResubmit
        '
        Me.TBBResubmit.ImageIndex = 8
        Me.TBBResubmit.ToolTipText = "Resubmit failed items"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBClear1
        '
        Me.TBBClear1.ImageIndex = 11
        Me.TBBClear1.ToolTipText = "Clear failures"
        '
        'TpDownloads
        '
        Me.TpDownloads.Controls.Add(Me.LVDownloads)
        Me.TpDownloads.Controls.Add(Me.TbDownloads)
        Me.TpDownloads.Location = New System.Drawing.Point(4, 22)
        Me.TpDownloads.Name = "TpDownloads"
        Me.TpDownloads.Size = New System.Drawing.Size(272, 173)
        Me.TpDownloads.TabIndex = 3
        Me.TpDownloads.Text = "Downloads"
        Me.TpDownloads.Visible = False
        '
        'LVDownloads
        '
        Me.LVDownloads.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHDownloadsSite, Me.CHDownloadsLocal, Me.CHDownloadsRemote, Me.CHDownloadsSize})
        Me.LVDownloads.ContextMenu = Me.CMTransfer
        Me.LVDownloads.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVDownloads.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVDownloads.FullRowSelect = True
        Me.LVDownloads.LargeImageList = Me.ILScheduler
        Me.LVDownloads.Location = New System.Drawing.Point(0, 26)
        Me.LVDownloads.Name = "LVDownloads"
        Me.LVDownloads.Size = New System.Drawing.Size(272, 147)
        Me.LVDownloads.SmallImageList = Me.ILScheduler
        Me.LVDownloads.TabIndex = 7
        Me.LVDownloads.View = System.Windows.Forms.View.Details
        '
        'CHDownloadsSite
        '
        Me.CHDownloadsSite.Text = "Site"
        '
        'CHDownloadsLocal
        '
        Me.CHDownloadsLocal.Text = "Local"
        '
        'CHDownloadsRemote
        '
        Me.CHDownloadsRemote.Text = "Remote"
        '
        'CHDownloadsSize
        '
        Me.CHDownloadsSize.Text = "Size"
        '
        'TbDownloads
        '
        Me.TbDownloads.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TbDownloads.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBBDownloadsClear})
        Me.TbDownloads.Divider = False
        Me.TbDownloads.DropDownArrows = True
        Me.TbDownloads.ImageList = Me.ILToolbar
        Me.TbDownloads.Location = New System.Drawing.Point(0, 0)
        Me.TbDownloads.Name = "TbDownloads"
        Me.TbDownloads.ShowToolTips = True
        Me.TbDownloads.Size = New System.Drawing.Size(272, 26)
        Me.TbDownloads.TabIndex = 8
        Me.TbDownloads.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBBDownloadsClear
        '
        Me.TBBDownloadsClear.ImageIndex = 11
        Me.TBBDownloadsClear.ToolTipText = "Clear downloads"
        '
        'TpUploads
        '
        Me.TpUploads.Controls.Add(Me.LvUploads)
        Me.TpUploads.Controls.Add(Me.TBUploads)
        Me.TpUploads.Location = New System.Drawing.Point(4, 22)
        Me.TpUploads.Name = "TpUploads"
        Me.TpUploads.Size = New System.Drawing.Size(272, 173)
        Me.TpUploads.TabIndex = 4
        Me.TpUploads.Text = "Uploads"
        Me.TpUploads.Visible = False
        '
        'LvUploads
        '
        Me.LvUploads.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHUploadsSite, Me.CHUploadsLocal, Me.CHUploadsRemote, Me.CHUploadsSize})
        Me.LvUploads.ContextMenu = Me.CMTransfer
        Me.LvUploads.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvUploads.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LvUploads.FullRowSelect = True
        Me.LvUploads.LargeImageList = Me.ILScheduler
        Me.LvUploads.Location = New System.Drawing.Point(0, 26)
        Me.LvUploads.Name = "LvUploads"
        Me.LvUploads.Size = New System.Drawing.Size(272, 147)
        Me.LvUploads.SmallImageList = Me.ILScheduler
        Me.LvUploads.TabIndex = 10
        Me.LvUploads.View = System.Windows.Forms.View.Details
        '
        'CHUploadsSite
        '
        Me.CHUploadsSite.Text = "Site"
        '
        'CHUploadsLocal
        '
        Me.CHUploadsLocal.Text = "Local"
        '
        'CHUploadsRemote
        '
        Me.CHUploadsRemote.Text = "Remote"
        '
        'CHUploadsSize
        '
        Me.CHUploadsSize.Text = "Size"
        '
        'TBUploads
        '
        Me.TBUploads.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBUploads.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBBUploadsClear})
        Me.TBUploads.Divider = False
        Me.TBUploads.DropDownArrows = True
        Me.TBUploads.ImageList = Me.ILToolbar
        Me.TBUploads.Location = New System.Drawing.Point(0, 0)
        Me.TBUploads.Name = "TBUploads"
        Me.TBUploads.ShowToolTips = True
        Me.TBUploads.Size = New System.Drawing.Size(272, 26)
        Me.TBUploads.TabIndex = 11
        Me.TBUploads.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBBUploadsClear
        '
        Me.TBBUploadsClear.ImageIndex = 11
        Me.TBBUploadsClear.ToolTipText = "Clear uploads"
        '
        'SBSch
        '
        Me.SBSch.Location = New System.Drawing.Point(0, 199)
        Me.SBSch.Name = "SBSch"
        Me.SBSch.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBPQueue, Me.SBPFailures, Me.SBPDownloads, Me.SBPUploads})
        Me.SBSch.ShowPanels = True
        Me.SBSch.Size = New System.Drawing.Size(280, 22)
        Me.SBSch.SizingGrip = False
        Me.SBSch.TabIndex = 7
        Me.SBSch.Text = "StatusBar1"
        '
        'SBPQueue
        '
        Me.SBPQueue.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBPQueue.Text = "Queue: 0"
        Me.SBPQueue.Width = 70
        '
        'SBPFailures
        '
        Me.SBPFailures.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBPFailures.Text = "Failures: 0"
        Me.SBPFailures.Width = 70
        '
        'SBPDownloads
        '
        Me.SBPDownloads.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBPDownloads.Text = "Downloads: 0 "
        Me.SBPDownloads.Width = 70
        '
        'SBPUploads
        '
        Me.SBPUploads.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBPUploads.Text = "Uploads: 0"
        Me.SBPUploads.Width = 70
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(0, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(270, 24)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "0 Threads running, total transfer speed is 0 kb/s"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(56, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "(Max threads)"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(9, 5)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.ReadOnly = True
        Me.NumericUpDown1.Size = New System.Drawing.Size(40, 20)
        Me.NumericUpDown1.TabIndex = 2
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown1.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.NumericUpDown1.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TBScheduler1
        '
        Me.TBScheduler1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBScheduler1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBBStart, Me.TBBStartAll, Me.TBBSep3, Me.TBBNew, Me.TBBEdit, Me.TBBDelete, Me.TBBEnableAll, Me.TBBDisableAll, Me.TBBSep7, Me.TBBToggleMessageWnd})
        Me.TBScheduler1.DropDownArrows = True
        Me.TBScheduler1.ImageList = Me.ILToolbar
        Me.TBScheduler1.Location = New System.Drawing.Point(0, 155)
        Me.TBScheduler1.Name = "TBScheduler1"
        Me.TBScheduler1.ShowToolTips = True
        Me.TBScheduler1.Size = New System.Drawing.Size(920, 28)
        Me.TBScheduler1.TabIndex = 1
        Me.TBScheduler1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBBStartAll
        '
        Me.TBBStartAll.ImageIndex = 24
        Me.TBBStartAll.ToolTipText = "Start All"
        '
        'TBBEnableAll
        '
        Me.TBBEnableAll.Enabled = False
        Me.TBBEnableAll.ImageIndex = 23
        Me.TBBEnableAll.ToolTipText = "Enable All Schedules"
        '
        'TBBDisableAll
        '
        Me.TBBDisableAll.Enabled = False
        Me.TBBDisableAll.ImageIndex = 7
        Me.TBBDisableAll.ToolTipText = "Disable All Schedules"
        '
        'TBBSep7
        '
        Me.TBBSep7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBToggleMessageWnd
        '
        Me.TBBToggleMessageWnd.Pushed = True
        Me.TBBToggleMessageWnd.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.TBBToggleMessageWnd.Text = "Show Messages"
        Me.TBBToggleMessageWnd.ToolTipText = "Hide/Show Ftp Commands"
        '
        'FSWatch
        '
        Me.FSWatch.EnableRaisingEvents = True
        Me.FSWatch.NotifyFilter = CType((((System.IO.NotifyFilters.FileName Or System.IO.NotifyFilters.DirectoryName) _
                    Or System.IO.NotifyFilters.Size) _
                    Or System.IO.NotifyFilters.CreationTime), System.IO.NotifyFilters)
        Me.FSWatch.SynchronizingObject = Me
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'OpenSchdulesFileDialog
        '
        Me.OpenSchdulesFileDialog.Filter = "Scheduled Files|*.csch"
        '
        'SaveScheduleFileDialog
        '
        Me.SaveScheduleFileDialog.FileName = "doc1"
        Me.SaveScheduleFileDialog.Filter = "Scheduled Files|*.csch"
        '
        'IFiles
        '
        Me.IFiles.ImageSize = New System.Drawing.Size(16, 16)
        Me.IFiles.ImageStream = CType(resources.GetObject("IFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IFiles.TransparentColor = System.Drawing.Color.Transparent
        '
        'QuickConnectToolBar
        '
        Me.QuickConnectToolBar.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.QuickConnectTlbBtn2})
        '
        'QuickConnectTlbBtn2
        '
        Me.QuickConnectTlbBtn2.Index = 0
        Me.QuickConnectTlbBtn2.Text = "Clear"
        '
        'QuickPanel
        '
        Me.QuickPanel.Controls.Add(Me.BtnQC)
        Me.QuickPanel.Controls.Add(Me.TxtPort)
        Me.QuickPanel.Controls.Add(Me.Label5)
        Me.QuickPanel.Controls.Add(Me.TxtPassword)
        Me.QuickPanel.Controls.Add(Me.Label4)
        Me.QuickPanel.Controls.Add(Me.TxtUsername)
        Me.QuickPanel.Controls.Add(Me.Label3)
        Me.QuickPanel.Controls.Add(Me.TxtAddress)
        Me.QuickPanel.Controls.Add(Me.Label2)
        Me.QuickPanel.Location = New System.Drawing.Point(9, 30)
        Me.QuickPanel.Name = "QuickPanel"
        Me.QuickPanel.Size = New System.Drawing.Size(903, 22)
        Me.QuickPanel.TabIndex = 16
        '
        'BtnQC
        '
        Me.BtnQC.Location = New System.Drawing.Point(498, 0)
        Me.BtnQC.Name = "BtnQC"
        Me.BtnQC.Size = New System.Drawing.Size(60, 22)
        Me.BtnQC.TabIndex = 8
        Me.BtnQC.Text = "  Connect"
        Me.BtnQC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtPort
        '
        Me.TxtPort.Location = New System.Drawing.Point(462, 0)
        Me.TxtPort.Name = "TxtPort"
        Me.TxtPort.Size = New System.Drawing.Size(32, 20)
        Me.TxtPort.TabIndex = 7
        Me.TxtPort.Text = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(432, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Port"
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(330, 0)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(95, 20)
        Me.TxtPassword.TabIndex = 5
        Me.TxtPassword.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(276, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Password:"
        '
        'TxtUsername
        '
        Me.TxtUsername.Location = New System.Drawing.Point(180, 0)
        Me.TxtUsername.Name = "TxtUsername"
        Me.TxtUsername.Size = New System.Drawing.Size(95, 20)
        Me.TxtUsername.TabIndex = 3
        Me.TxtUsername.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(144, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "User:"
        '
        'TxtAddress
        '
        Me.TxtAddress.Location = New System.Drawing.Point(48, 0)
        Me.TxtAddress.Name = "TxtAddress"
        Me.TxtAddress.Size = New System.Drawing.Size(95, 20)
        Me.TxtAddress.TabIndex = 1
        Me.TxtAddress.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Address:"
        '
        'RebarWrapper1
        '
        Me.RebarWrapper1.Bands.Add(Me.BandWrapper2)
        Me.RebarWrapper1.Bands.Add(Me.BandWrapper3)
        Me.RebarWrapper1.Controls.Add(Me.TBScheduler)
        Me.RebarWrapper1.Controls.Add(Me.QuickPanel)
        Me.RebarWrapper1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RebarWrapper1.Location = New System.Drawing.Point(0, 0)
        Me.RebarWrapper1.Name = "RebarWrapper1"
        Me.RebarWrapper1.Size = New System.Drawing.Size(920, 58)
        Me.RebarWrapper1.TabIndex = 17
        Me.RebarWrapper1.Text = "RebarWrapper1"
        Me.RebarWrapper1.VariantHeight = False
        '
        'BandWrapper2
        '
        Me.BandWrapper2.Child = Me.TBScheduler
        Me.BandWrapper2.Header = -1
        Me.BandWrapper2.Integral = 1
        Me.BandWrapper2.MaxHeight = 22
        Me.BandWrapper2.MinHeight = 22
        Me.BandWrapper2.MinWidth = 247
        '
        'TBScheduler
        '
        Me.TBScheduler.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBScheduler.AutoSize = False
        Me.TBScheduler.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBBConnect, Me.TBBDisconnect, Me.TBBSep5, Me.TBBRefresh, Me.TBBSep6, Me.TBBUpload, Me.TBBDownload, Me.TBBSep4, Me.TBBDirectoryInfo, Me.TBBCompareDirs, Me.TBBServerInfo, Me.TBBSep8, Me.TBBHelp})
        Me.TBScheduler.Divider = False
        Me.TBScheduler.Dock = System.Windows.Forms.DockStyle.None
        Me.TBScheduler.DropDownArrows = True
        Me.TBScheduler.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBScheduler.ImageList = Me.ILToolbar
        Me.TBScheduler.Location = New System.Drawing.Point(9, 2)
        Me.TBScheduler.Name = "TBScheduler"
        Me.TBScheduler.ShowToolTips = True
        Me.TBScheduler.Size = New System.Drawing.Size(903, 28)
        Me.TBScheduler.TabIndex = 18
        Me.TBScheduler.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBBConnect
        '
        Me.TBBConnect.ImageIndex = 14
        Me.TBBConnect.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.TBBConnect.ToolTipText = "Connect"
        '
        'TBBDisconnect
        '
        Me.TBBDisconnect.ImageIndex = 1
        Me.TBBDisconnect.ToolTipText = "Disconnect"
        '
        'TBBSep5
        '
        Me.TBBSep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBRefresh
        '
        Me.TBBRefresh.ImageIndex = 22
        Me.TBBRefresh.ToolTipText = "Refresh"
        '
        'TBBSep6
        '
        Me.TBBSep6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBUpload
        '
        Me.TBBUpload.ImageIndex = 18
        Me.TBBUpload.ToolTipText = "Upload"
        '
        'TBBDownload
        '
        Me.TBBDownload.ImageIndex = 19
        Me.TBBDownload.ToolTipText = "Download"
        '
        'TBBSep4
        '
        Me.TBBSep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBDirectoryInfo
        '
        Me.TBBDirectoryInfo.ImageIndex = 15
        Me.TBBDirectoryInfo.ToolTipText = "Directory Information"
        '
        'TBBCompareDirs
        '
        Me.TBBCompareDirs.ImageIndex = 16
        Me.TBBCompareDirs.ToolTipText = "Compare Directories"
        '
        'TBBServerInfo
        '
        Me.TBBServerInfo.ImageIndex = 17
        Me.TBBServerInfo.ToolTipText = "Server Information"
        '
        'TBBSep8
        '
        Me.TBBSep8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBHelp
        '
        Me.TBBHelp.ImageIndex = 20
        '
        'BandWrapper3
        '
        Me.BandWrapper3.Child = Me.QuickPanel
        Me.BandWrapper3.Header = -1
        Me.BandWrapper3.Integral = 1
        Me.BandWrapper3.MaxHeight = 22
        Me.BandWrapper3.MinHeight = 22
        Me.BandWrapper3.MinWidth = 592
        Me.BandWrapper3.ShowCaption = False
        '
        'BandWrapper4
        '
        Me.BandWrapper4.Header = -1
        Me.BandWrapper4.Integral = 1
        Me.BandWrapper4.MaxHeight = 0
        '
        'LblConnection
        '
        Me.LblConnection.Location = New System.Drawing.Point(240, 80)
        Me.LblConnection.Name = "LblConnection"
        Me.LblConnection.TabIndex = 18
        '
        'LogTimer
        '
        Me.LogTimer.Interval = 500
        '
        'FrmScheduler
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(920, 529)
        Me.Controls.Add(Me.PnlLocal)
        Me.Controls.Add(Me.SpltStatus)
        Me.Controls.Add(Me.PnlTabControls)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PnlRemote)
        Me.Controls.Add(Me.SPLTScheduler)
        Me.Controls.Add(Me.LVScheduler)
        Me.Controls.Add(Me.TBScheduler1)
        Me.Controls.Add(Me.SpltSchedular1)
        Me.Controls.Add(Me.RFTSvrMsg)
        Me.Controls.Add(Me.RebarWrapper1)
        Me.Controls.Add(Me.LblConnection)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MMScheduler
        Me.Name = "FrmScheduler"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MELDEMEX"
        Me.PnlRemote.ResumeLayout(False)
        CType(Me.SBPRemote, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBPRemoteSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InternetStatus1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InternetStatus2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRemoteTop.ResumeLayout(False)
        Me.PnlLocal.ResumeLayout(False)
        CType(Me.SBPLocal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBPLocalSelected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLocalTop.ResumeLayout(False)
        Me.PnlTabControls.ResumeLayout(False)
        Me.TCScheduler.ResumeLayout(False)
        Me.TPQueue.ResumeLayout(False)
        Me.PnlQueueAttempts.ResumeLayout(False)
        CType(Me.UPAttempts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TPThreads.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.UDThreads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TPFailures.ResumeLayout(False)
        Me.TpDownloads.ResumeLayout(False)
        Me.TpUploads.ResumeLayout(False)
        CType(Me.SBPQueue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBPFailures, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBPDownloads, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBPUploads, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FSWatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.QuickPanel.ResumeLayout(False)
        Me.RebarWrapper1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
