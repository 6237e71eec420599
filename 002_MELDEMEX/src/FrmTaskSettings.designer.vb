Partial Class FrmTaskSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents TCTaskSettings As System.Windows.Forms.TabControl
    Friend WithEvents TPTask As System.Windows.Forms.TabPage
    Friend WithEvents CBDelete As System.Windows.Forms.CheckBox
    Friend WithEvents CBEnable As System.Windows.Forms.CheckBox
    Friend WithEvents TPSchedule As System.Windows.Forms.TabPage
    Friend WithEvents gbDaily As System.Windows.Forms.GroupBox
    Friend WithEvents nudDaily As System.Windows.Forms.NumericUpDown
    Friend WithEvents GBMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents BtnAdvanced As System.Windows.Forms.Button
    Friend WithEvents DTPStartAt As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblAt As System.Windows.Forms.Label
    Friend WithEvents DTPStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblStartDate As System.Windows.Forms.Label
    Friend WithEvents CMBSchedule As System.Windows.Forms.ComboBox
    Friend WithEvents LblSchedule As System.Windows.Forms.Label
    Friend WithEvents BtnSelectMonths As System.Windows.Forms.Button
    Friend WithEvents CMBWeek As System.Windows.Forms.ComboBox
    Friend WithEvents CMBWeekNumber As System.Windows.Forms.ComboBox
    Friend WithEvents RDWeekDay As System.Windows.Forms.RadioButton
    Friend WithEvents NUDDayOfMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents RBDayOfMonth As System.Windows.Forms.RadioButton
    Friend WithEvents LblMonths As System.Windows.Forms.Label
    Friend WithEvents Lstremotes As System.Windows.Forms.ListView
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents NUDMonthly As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblMonthly As System.Windows.Forms.Label
    Friend WithEvents GBWeekly As System.Windows.Forms.GroupBox
    Friend WithEvents ChLevel As System.Windows.Forms.ColumnHeader
    Friend WithEvents ChDelay As System.Windows.Forms.ColumnHeader
    Friend WithEvents ChRemotepath As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents LblLocal As System.Windows.Forms.Label
    Friend WithEvents TxtLocal As System.Windows.Forms.TextBox
    Friend WithEvents CBIsLocalFolder As System.Windows.Forms.CheckBox
    Friend WithEvents btnlocalbrowse As System.Windows.Forms.Button
    Friend WithEvents LblWeek As System.Windows.Forms.Label
    Friend WithEvents cmbComments As System.Windows.Forms.ComboBox
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LblEveryWeek As System.Windows.Forms.Label
    Friend WithEvents LblSite As System.Windows.Forms.Label
    Friend WithEvents TPAction As System.Windows.Forms.TabPage
    Friend WithEvents LblDays As System.Windows.Forms.Label
    Friend WithEvents CBSunday As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CBSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CBFriday As System.Windows.Forms.CheckBox
    Friend WithEvents CBThursday As System.Windows.Forms.CheckBox
    Friend WithEvents CBWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents TxtSite As System.Windows.Forms.TextBox
    Friend WithEvents CBTuesday As System.Windows.Forms.CheckBox
    Friend WithEvents BtnSites As System.Windows.Forms.Button
    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents GBSite As System.Windows.Forms.GroupBox
    Friend WithEvents TxtTMLogPath As System.Windows.Forms.TextBox
    Friend WithEvents CBMonday As System.Windows.Forms.CheckBox
    Friend WithEvents NUDWeekly As System.Windows.Forms.NumericUpDown
    Friend WithEvents GBAction As System.Windows.Forms.GroupBox
    Friend WithEvents CMBAction As System.Windows.Forms.ComboBox
    Friend WithEvents LblAction As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BtnOk = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.TCTaskSettings = New System.Windows.Forms.TabControl
        Me.TPTask = New System.Windows.Forms.TabPage
        Me.GBSite = New System.Windows.Forms.GroupBox
        Me.BtnSites = New System.Windows.Forms.Button
        Me.TxtSite = New System.Windows.Forms.TextBox
        Me.LblSite = New System.Windows.Forms.Label
        Me.CBDelete = New System.Windows.Forms.CheckBox
        Me.CBEnable = New System.Windows.Forms.CheckBox
        Me.TPSchedule = New System.Windows.Forms.TabPage
        Me.BtnAdvanced = New System.Windows.Forms.Button
        Me.DTPStartAt = New System.Windows.Forms.DateTimePicker
        Me.LblAt = New System.Windows.Forms.Label
        Me.DTPStartDate = New System.Windows.Forms.DateTimePicker
        Me.LblStartDate = New System.Windows.Forms.Label
        Me.CMBSchedule = New System.Windows.Forms.ComboBox
        Me.LblSchedule = New System.Windows.Forms.Label
        Me.GBMonthly = New System.Windows.Forms.GroupBox
        Me.BtnSelectMonths = New System.Windows.Forms.Button
        Me.CMBWeek = New System.Windows.Forms.ComboBox
        Me.CMBWeekNumber = New System.Windows.Forms.ComboBox
        Me.RDWeekDay = New System.Windows.Forms.RadioButton
        Me.NUDDayOfMonth = New System.Windows.Forms.NumericUpDown
        Me.RBDayOfMonth = New System.Windows.Forms.RadioButton
        Me.LblMonths = New System.Windows.Forms.Label
        Me.NUDMonthly = New System.Windows.Forms.NumericUpDown
        Me.LblMonthly = New System.Windows.Forms.Label
        Me.GBWeekly = New System.Windows.Forms.GroupBox
        Me.CBSunday = New System.Windows.Forms.CheckBox
        Me.CBSaturday = New System.Windows.Forms.CheckBox
        Me.CBFriday = New System.Windows.Forms.CheckBox
        Me.CBThursday = New System.Windows.Forms.CheckBox
        Me.CBWednesday = New System.Windows.Forms.CheckBox
        Me.CBTuesday = New System.Windows.Forms.CheckBox
        Me.CBMonday = New System.Windows.Forms.CheckBox
        Me.LblWeek = New System.Windows.Forms.Label
        Me.NUDWeekly = New System.Windows.Forms.NumericUpDown
        Me.LblEveryWeek = New System.Windows.Forms.Label
        Me.gbDaily = New System.Windows.Forms.GroupBox
        Me.LblDays = New System.Windows.Forms.Label
        Me.nudDaily = New System.Windows.Forms.NumericUpDown
        Me.lblEvery = New System.Windows.Forms.Label
        Me.TPAction = New System.Windows.Forms.TabPage
        Me.GBAction = New System.Windows.Forms.GroupBox
        Me.BtnAdd = New System.Windows.Forms.Button
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.Lstremotes = New System.Windows.Forms.ListView
        Me.ChRemotepath = New System.Windows.Forms.ColumnHeader
        Me.ChDelay = New System.Windows.Forms.ColumnHeader
        Me.ChLevel = New System.Windows.Forms.ColumnHeader
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnlocalbrowse = New System.Windows.Forms.Button
        Me.CBIsLocalFolder = New System.Windows.Forms.CheckBox
        Me.TxtLocal = New System.Windows.Forms.TextBox
        Me.LblLocal = New System.Windows.Forms.Label
        Me.CMBAction = New System.Windows.Forms.ComboBox
        Me.LblAction = New System.Windows.Forms.Label
        Me.TxtTMLogPath = New System.Windows.Forms.TextBox
        Me.cmbComments = New System.Windows.Forms.ComboBox
        Me.LblName = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog
        Me.TCTaskSettings.SuspendLayout()
        Me.TPTask.SuspendLayout()
        Me.GBSite.SuspendLayout()
        Me.TPSchedule.SuspendLayout()
        Me.GBMonthly.SuspendLayout()
        CType(Me.NUDDayOfMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUDMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBWeekly.SuspendLayout()
        CType(Me.NUDWeekly, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDaily.SuspendLayout()
        CType(Me.nudDaily, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TPAction.SuspendLayout()
        Me.GBAction.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(298, 397)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(56, 27)
        Me.BtnOk.TabIndex = 0
        Me.BtnOk.Text = "OK"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(360, 397)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(56, 27)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "Cancel"
        '
        'TCTaskSettings
        '
        Me.TCTaskSettings.Controls.Add(Me.TPTask)
        Me.TCTaskSettings.Controls.Add(Me.TPSchedule)
        Me.TCTaskSettings.Controls.Add(Me.TPAction)
        Me.TCTaskSettings.ItemSize = New System.Drawing.Size(74, 30)
        Me.TCTaskSettings.Location = New System.Drawing.Point(3, 5)
        Me.TCTaskSettings.Name = "TCTaskSettings"
        Me.TCTaskSettings.SelectedIndex = 0
        Me.TCTaskSettings.Size = New System.Drawing.Size(413, 387)
        Me.TCTaskSettings.TabIndex = 2
        '
        'TPTask
        '
        Me.TPTask.Controls.Add(Me.GBSite)
        Me.TPTask.Controls.Add(Me.CBDelete)
        Me.TPTask.Controls.Add(Me.CBEnable)
        Me.TPTask.Location = New System.Drawing.Point(4, 34)
        Me.TPTask.Name = "TPTask"
        Me.TPTask.Size = New System.Drawing.Size(405, 349)
        Me.TPTask.TabIndex = 0
        Me.TPTask.Text = "Task"
        '
        'GBSite
        '
        Me.GBSite.Controls.Add(Me.BtnSites)
        Me.GBSite.Controls.Add(Me.TxtSite)
        Me.GBSite.Controls.Add(Me.LblSite)
        Me.GBSite.Location = New System.Drawing.Point(14, 8)
        Me.GBSite.Name = "GBSite"
        Me.GBSite.Size = New System.Drawing.Size(376, 72)
        Me.GBSite.TabIndex = 7
        Me.GBSite.TabStop = False
        '
        'BtnSites
        '
        Me.BtnSites.Location = New System.Drawing.Point(327, 30)
        Me.BtnSites.Name = "BtnSites"
        Me.BtnSites.Size = New System.Drawing.Size(32, 27)
        Me.BtnSites.TabIndex = 7
        Me.BtnSites.Text = "..."
        '
        'TxtSite
        '
        Me.TxtSite.AutoSize = False
        Me.TxtSite.Location = New System.Drawing.Point(17, 29)
        Me.TxtSite.Name = "TxtSite"
        Me.TxtSite.ReadOnly = True
        Me.TxtSite.Size = New System.Drawing.Size(304, 23)
        Me.TxtSite.TabIndex = 6
        Me.TxtSite.Text = ""
        '
        'LblSite
        '
        Me.LblSite.AutoSize = True
        Me.LblSite.Location = New System.Drawing.Point(17, 12)
        Me.LblSite.Name = "LblSite"
        Me.LblSite.Size = New System.Drawing.Size(30, 16)
        Me.LblSite.TabIndex = 5
        Me.LblSite.Text = "Site :"
        '
        'CBDelete
        '
        Me.CBDelete.Location = New System.Drawing.Point(18, 133)
        Me.CBDelete.Name = "CBDelete"
        Me.CBDelete.Size = New System.Drawing.Size(174, 16)
        Me.CBDelete.TabIndex = 6
        Me.CBDelete.Text = "Delete the task when finished"
        '
        'CBEnable
        '
        Me.CBEnable.Checked = True
        Me.CBEnable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBEnable.Location = New System.Drawing.Point(18, 106)
        Me.CBEnable.Name = "CBEnable"
        Me.CBEnable.Size = New System.Drawing.Size(102, 16)
        Me.CBEnable.TabIndex = 5
        Me.CBEnable.Text = "Enable the task"
        '
        'TPSchedule
        '
        Me.TPSchedule.Controls.Add(Me.BtnAdvanced)
        Me.TPSchedule.Controls.Add(Me.DTPStartAt)
        Me.TPSchedule.Controls.Add(Me.LblAt)
        Me.TPSchedule.Controls.Add(Me.DTPStartDate)
        Me.TPSchedule.Controls.Add(Me.LblStartDate)
        Me.TPSchedule.Controls.Add(Me.CMBSchedule)
        Me.TPSchedule.Controls.Add(Me.LblSchedule)
        Me.TPSchedule.Controls.Add(Me.GBMonthly)
        Me.TPSchedule.Controls.Add(Me.GBWeekly)
        Me.TPSchedule.Controls.Add(Me.gbDaily)
        Me.TPSchedule.Location = New System.Drawing.Point(4, 34)
        Me.TPSchedule.Name = "TPSchedule"
        Me.TPSchedule.Size = New System.Drawing.Size(405, 349)
        Me.TPSchedule.TabIndex = 1
        Me.TPSchedule.Text = "Schedule"
        Me.TPSchedule.Visible = False
        '
        'BtnAdvanced
        '
        Me.BtnAdvanced.Location = New System.Drawing.Point(275, 13)
        Me.BtnAdvanced.Name = "BtnAdvanced"
        Me.BtnAdvanced.Size = New System.Drawing.Size(77, 27)
        Me.BtnAdvanced.TabIndex = 9
        Me.BtnAdvanced.Text = "Advanced"
        '
        'DTPStartAt
        '
        Me.DTPStartAt.CustomFormat = ""
        Me.DTPStartAt.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DTPStartAt.Location = New System.Drawing.Point(291, 49)
        Me.DTPStartAt.Name = "DTPStartAt"
        Me.DTPStartAt.ShowUpDown = True
        Me.DTPStartAt.Size = New System.Drawing.Size(88, 20)
        Me.DTPStartAt.TabIndex = 8
        '
        'LblAt
        '
        Me.LblAt.AutoSize = True
        Me.LblAt.Location = New System.Drawing.Point(268, 51)
        Me.LblAt.Name = "LblAt"
        Me.LblAt.Size = New System.Drawing.Size(21, 16)
        Me.LblAt.TabIndex = 7
        Me.LblAt.Text = "At :"
        '
        'DTPStartDate
        '
        Me.DTPStartDate.CustomFormat = ""
        Me.DTPStartDate.Location = New System.Drawing.Point(74, 49)
        Me.DTPStartDate.Name = "DTPStartDate"
        Me.DTPStartDate.Size = New System.Drawing.Size(192, 20)
        Me.DTPStartDate.TabIndex = 6
        '
        'LblStartDate
        '
        Me.LblStartDate.Location = New System.Drawing.Point(18, 51)
        Me.LblStartDate.Name = "LblStartDate"
        Me.LblStartDate.Size = New System.Drawing.Size(80, 16)
        Me.LblStartDate.TabIndex = 5
        Me.LblStartDate.Text = "Start on :"
        '
        'CMBSchedule
        '
        Me.CMBSchedule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBSchedule.Items.AddRange(New Object() {"Once", "Daily", "Weekly", "Monthly"})
        Me.CMBSchedule.Location = New System.Drawing.Point(74, 14)
        Me.CMBSchedule.MaxDropDownItems = 5
        Me.CMBSchedule.Name = "CMBSchedule"
        Me.CMBSchedule.Size = New System.Drawing.Size(190, 22)
        Me.CMBSchedule.TabIndex = 1
        '
        'LblSchedule
        '
        Me.LblSchedule.AutoSize = True
        Me.LblSchedule.Location = New System.Drawing.Point(18, 17)
        Me.LblSchedule.Name = "LblSchedule"
        Me.LblSchedule.Size = New System.Drawing.Size(58, 16)
        Me.LblSchedule.TabIndex = 0
        Me.LblSchedule.Text = "Schedule :"
        '
        'GBMonthly
        '
        Me.GBMonthly.Controls.Add(Me.BtnSelectMonths)
        Me.GBMonthly.Controls.Add(Me.CMBWeek)
        Me.GBMonthly.Controls.Add(Me.CMBWeekNumber)
        Me.GBMonthly.Controls.Add(Me.RDWeekDay)
        Me.GBMonthly.Controls.Add(Me.NUDDayOfMonth)
        Me.GBMonthly.Controls.Add(Me.RBDayOfMonth)
        Me.GBMonthly.Controls.Add(Me.LblMonths)
        Me.GBMonthly.Controls.Add(Me.NUDMonthly)
        Me.GBMonthly.Controls.Add(Me.LblMonthly)
        Me.GBMonthly.Location = New System.Drawing.Point(18, 106)
        Me.GBMonthly.Name = "GBMonthly"
        Me.GBMonthly.Size = New System.Drawing.Size(360, 168)
        Me.GBMonthly.TabIndex = 12
        Me.GBMonthly.TabStop = False
        Me.GBMonthly.Text = "Schedule"
        Me.GBMonthly.Visible = False
        '
        'BtnSelectMonths
        '
        Me.BtnSelectMonths.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSelectMonths.Location = New System.Drawing.Point(13, 130)
        Me.BtnSelectMonths.Name = "BtnSelectMonths"
        Me.BtnSelectMonths.Size = New System.Drawing.Size(104, 27)
        Me.BtnSelectMonths.TabIndex = 23
        Me.BtnSelectMonths.Text = "Select months"
        '
        'CMBWeek
        '
        Me.CMBWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBWeek.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBWeek.ItemHeight = 15
        Me.CMBWeek.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
        Me.CMBWeek.Location = New System.Drawing.Point(156, 91)
        Me.CMBWeek.Name = "CMBWeek"
        Me.CMBWeek.Size = New System.Drawing.Size(96, 23)
        Me.CMBWeek.TabIndex = 22
        '
        'CMBWeekNumber
        '
        Me.CMBWeekNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBWeekNumber.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBWeekNumber.ItemHeight = 15
        Me.CMBWeekNumber.Items.AddRange(New Object() {"First", "Second", "Third", "Fourth", "Last"})
        Me.CMBWeekNumber.Location = New System.Drawing.Point(58, 91)
        Me.CMBWeekNumber.Name = "CMBWeekNumber"
        Me.CMBWeekNumber.Size = New System.Drawing.Size(88, 23)
        Me.CMBWeekNumber.TabIndex = 21
        '
        'RDWeekDay
        '
        Me.RDWeekDay.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RDWeekDay.Location = New System.Drawing.Point(12, 94)
        Me.RDWeekDay.Name = "RDWeekDay"
        Me.RDWeekDay.Size = New System.Drawing.Size(345, 16)
        Me.RDWeekDay.TabIndex = 20
        Me.RDWeekDay.Text = "The                                                               of the month(s)"
        '
        'NUDDayOfMonth
        '
        Me.NUDDayOfMonth.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUDDayOfMonth.Location = New System.Drawing.Point(58, 57)
        Me.NUDDayOfMonth.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NUDDayOfMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUDDayOfMonth.Name = "NUDDayOfMonth"
        Me.NUDDayOfMonth.Size = New System.Drawing.Size(40, 21)
        Me.NUDDayOfMonth.TabIndex = 19
        Me.NUDDayOfMonth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NUDDayOfMonth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RBDayOfMonth
        '
        Me.RBDayOfMonth.Checked = True
        Me.RBDayOfMonth.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBDayOfMonth.Location = New System.Drawing.Point(12, 59)
        Me.RBDayOfMonth.Name = "RBDayOfMonth"
        Me.RBDayOfMonth.Size = New System.Drawing.Size(280, 16)
        Me.RBDayOfMonth.TabIndex = 18
        Me.RBDayOfMonth.TabStop = True
        Me.RBDayOfMonth.Text = "Day                    of the month(s)"
        '
        'LblMonths
        '
        Me.LblMonths.AutoSize = True
        Me.LblMonths.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMonths.Location = New System.Drawing.Point(103, 27)
        Me.LblMonths.Name = "LblMonths"
        Me.LblMonths.Size = New System.Drawing.Size(53, 17)
        Me.LblMonths.TabIndex = 17
        Me.LblMonths.Text = "month(s)"
        '
        'NUDMonthly
        '
        Me.NUDMonthly.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUDMonthly.Location = New System.Drawing.Point(57, 24)
        Me.NUDMonthly.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NUDMonthly.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUDMonthly.Name = "NUDMonthly"
        Me.NUDMonthly.Size = New System.Drawing.Size(40, 21)
        Me.NUDMonthly.TabIndex = 16
        Me.NUDMonthly.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NUDMonthly.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'LblMonthly
        '
        Me.LblMonthly.AutoSize = True
        Me.LblMonthly.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMonthly.Location = New System.Drawing.Point(12, 27)
        Me.LblMonthly.Name = "LblMonthly"
        Me.LblMonthly.Size = New System.Drawing.Size(36, 17)
        Me.LblMonthly.TabIndex = 15
        Me.LblMonthly.Text = "Every"
        '
        'GBWeekly
        '
        Me.GBWeekly.Controls.Add(Me.CBSunday)
        Me.GBWeekly.Controls.Add(Me.CBSaturday)
        Me.GBWeekly.Controls.Add(Me.CBFriday)
        Me.GBWeekly.Controls.Add(Me.CBThursday)
        Me.GBWeekly.Controls.Add(Me.CBWednesday)
        Me.GBWeekly.Controls.Add(Me.CBTuesday)
        Me.GBWeekly.Controls.Add(Me.CBMonday)
        Me.GBWeekly.Controls.Add(Me.LblWeek)
        Me.GBWeekly.Controls.Add(Me.NUDWeekly)
        Me.GBWeekly.Controls.Add(Me.LblEveryWeek)
        Me.GBWeekly.Location = New System.Drawing.Point(18, 106)
        Me.GBWeekly.Name = "GBWeekly"
        Me.GBWeekly.Size = New System.Drawing.Size(360, 168)
        Me.GBWeekly.TabIndex = 11
        Me.GBWeekly.TabStop = False
        Me.GBWeekly.Text = "Schedule"
        Me.GBWeekly.Visible = False
        '
        'CBSunday
        '
        Me.CBSunday.Checked = True
        Me.CBSunday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBSunday.Location = New System.Drawing.Point(256, 64)
        Me.CBSunday.Name = "CBSunday"
        Me.CBSunday.Size = New System.Drawing.Size(90, 24)
        Me.CBSunday.TabIndex = 24
        Me.CBSunday.Text = "Sunday"
        '
        'CBSaturday
        '
        Me.CBSaturday.Checked = True
        Me.CBSaturday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBSaturday.Location = New System.Drawing.Point(136, 128)
        Me.CBSaturday.Name = "CBSaturday"
        Me.CBSaturday.TabIndex = 23
        Me.CBSaturday.Text = "Saturday"
        '
        'CBFriday
        '
        Me.CBFriday.Checked = True
        Me.CBFriday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBFriday.Location = New System.Drawing.Point(136, 96)
        Me.CBFriday.Name = "CBFriday"
        Me.CBFriday.TabIndex = 22
        Me.CBFriday.Text = "Friday"
        '
        'CBThursday
        '
        Me.CBThursday.Checked = True
        Me.CBThursday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBThursday.Location = New System.Drawing.Point(136, 64)
        Me.CBThursday.Name = "CBThursday"
        Me.CBThursday.TabIndex = 21
        Me.CBThursday.Text = "Thursday"
        '
        'CBWednesday
        '
        Me.CBWednesday.Checked = True
        Me.CBWednesday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBWednesday.Location = New System.Drawing.Point(16, 128)
        Me.CBWednesday.Name = "CBWednesday"
        Me.CBWednesday.TabIndex = 20
        Me.CBWednesday.Text = "Wednesday"
        '
        'CBTuesday
        '
        Me.CBTuesday.Checked = True
        Me.CBTuesday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBTuesday.Location = New System.Drawing.Point(16, 96)
        Me.CBTuesday.Name = "CBTuesday"
        Me.CBTuesday.TabIndex = 19
        Me.CBTuesday.Text = "Tuesday"
        '
        'CBMonday
        '
        Me.CBMonday.Checked = True
        Me.CBMonday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBMonday.Location = New System.Drawing.Point(16, 64)
        Me.CBMonday.Name = "CBMonday"
        Me.CBMonday.TabIndex = 18
        Me.CBMonday.Text = "Monday"
        '
        'LblWeek
        '
        Me.LblWeek.AutoSize = True
        Me.LblWeek.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblWeek.Location = New System.Drawing.Point(103, 27)
        Me.LblWeek.Name = "LblWeek"
        Me.LblWeek.Size = New System.Drawing.Size(51, 17)
        Me.LblWeek.TabIndex = 17
        Me.LblWeek.Text = "Week(s)"
        '
        'NUDWeekly
        '
        Me.NUDWeekly.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUDWeekly.Location = New System.Drawing.Point(57, 24)
        Me.NUDWeekly.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NUDWeekly.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUDWeekly.Name = "NUDWeekly"
        Me.NUDWeekly.Size = New System.Drawing.Size(40, 21)
        Me.NUDWeekly.TabIndex = 16
        Me.NUDWeekly.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NUDWeekly.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'LblEveryWeek
        '
        Me.LblEveryWeek.AutoSize = True
        Me.LblEveryWeek.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEveryWeek.Location = New System.Drawing.Point(12, 27)
        Me.LblEveryWeek.Name = "LblEveryWeek"
        Me.LblEveryWeek.Size = New System.Drawing.Size(36, 17)
        Me.LblEveryWeek.TabIndex = 15
        Me.LblEveryWeek.Text = "Every"
        '
        'gbDaily
        '
        Me.gbDaily.Controls.Add(Me.LblDays)
        Me.gbDaily.Controls.Add(Me.nudDaily)
        Me.gbDaily.Controls.Add(Me.lblEvery)
        Me.gbDaily.Location = New System.Drawing.Point(18, 106)
        Me.gbDaily.Name = "gbDaily"
        Me.gbDaily.Size = New System.Drawing.Size(360, 168)
        Me.gbDaily.TabIndex = 10
        Me.gbDaily.TabStop = False
        Me.gbDaily.Text = "Schedule"
        Me.gbDaily.Visible = False
        '
        'LblDays
        '
        Me.LblDays.AutoSize = True
        Me.LblDays.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDays.Location = New System.Drawing.Point(103, 27)
        Me.LblDays.Name = "LblDays"
        Me.LblDays.Size = New System.Drawing.Size(41, 17)
        Me.LblDays.TabIndex = 17
        Me.LblDays.Text = "Day(s)"
        '
        'nudDaily
        '
        Me.nudDaily.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudDaily.Location = New System.Drawing.Point(57, 24)
        Me.nudDaily.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudDaily.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDaily.Name = "nudDaily"
        Me.nudDaily.Size = New System.Drawing.Size(40, 21)
        Me.nudDaily.TabIndex = 16
        Me.nudDaily.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDaily.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEvery
        '
        Me.lblEvery.AutoSize = True
        Me.lblEvery.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvery.Location = New System.Drawing.Point(12, 27)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.Size = New System.Drawing.Size(36, 17)
        Me.lblEvery.TabIndex = 15
        Me.lblEvery.Text = "Every"
        '
        'TPAction
        '
        Me.TPAction.Controls.Add(Me.GBAction)
        Me.TPAction.Controls.Add(Me.TxtTMLogPath)
        Me.TPAction.Location = New System.Drawing.Point(4, 34)
        Me.TPAction.Name = "TPAction"
        Me.TPAction.Size = New System.Drawing.Size(405, 349)
        Me.TPAction.TabIndex = 2
        Me.TPAction.Text = "Action"
        Me.TPAction.Visible = False
        '
        'GBAction
        '
        Me.GBAction.Controls.Add(Me.BtnAdd)
        Me.GBAction.Controls.Add(Me.BtnDelete)
        Me.GBAction.Controls.Add(Me.Lstremotes)
        Me.GBAction.Controls.Add(Me.Button2)
        Me.GBAction.Controls.Add(Me.Label3)
        Me.GBAction.Controls.Add(Me.GroupBox1)
        Me.GBAction.Controls.Add(Me.CMBAction)
        Me.GBAction.Controls.Add(Me.LblAction)
        Me.GBAction.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GBAction.Location = New System.Drawing.Point(3, 3)
        Me.GBAction.Name = "GBAction"
        Me.GBAction.Size = New System.Drawing.Size(397, 341)
        Me.GBAction.TabIndex = 8
        Me.GBAction.TabStop = False
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(335, 66)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(56, 27)
        Me.BtnAdd.TabIndex = 2
        Me.BtnAdd.Text = "Add"
        '
        'BtnDelete
        '
        Me.BtnDelete.Location = New System.Drawing.Point(275, 66)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(56, 27)
        Me.BtnDelete.TabIndex = 1
        Me.BtnDelete.Text = "Delete"
        '
        'Lstremotes
        '
        Me.Lstremotes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ChRemotepath, Me.ChDelay, Me.ChLevel})
        Me.Lstremotes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lstremotes.FullRowSelect = True
        Me.Lstremotes.Location = New System.Drawing.Point(8, 98)
        Me.Lstremotes.Name = "Lstremotes"
        Me.Lstremotes.Size = New System.Drawing.Size(380, 128)
        Me.Lstremotes.TabIndex = 3
        Me.Lstremotes.View = System.Windows.Forms.View.Details
        '
        'ChRemotepath
        '
        Me.ChRemotepath.Text = "  Remote Path"
        Me.ChRemotepath.Width = 198
        '
        'ChDelay
        '
        Me.ChDelay.Text = "Delay"
        Me.ChDelay.Width = 64
        '
        'ChLevel
        '
        Me.ChLevel.Text = "Level / Folder"
        Me.ChLevel.Width = 110
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1074, 70)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 26)
        Me.Button2.TabIndex = 29
        Me.Button2.Text = "Add"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(196, 14)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Check for the following remote path(s)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnlocalbrowse)
        Me.GroupBox1.Controls.Add(Me.CBIsLocalFolder)
        Me.GroupBox1.Controls.Add(Me.TxtLocal)
        Me.GroupBox1.Controls.Add(Me.LblLocal)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(10, 232)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(378, 98)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'btnlocalbrowse
        '
        Me.btnlocalbrowse.Location = New System.Drawing.Point(336, 39)
        Me.btnlocalbrowse.Name = "btnlocalbrowse"
        Me.btnlocalbrowse.Size = New System.Drawing.Size(32, 27)
        Me.btnlocalbrowse.TabIndex = 4
        Me.btnlocalbrowse.Text = "..."
        '
        'CBIsLocalFolder
        '
        Me.CBIsLocalFolder.Checked = True
        Me.CBIsLocalFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBIsLocalFolder.Enabled = False
        Me.CBIsLocalFolder.Location = New System.Drawing.Point(9, 67)
        Me.CBIsLocalFolder.Name = "CBIsLocalFolder"
        Me.CBIsLocalFolder.Size = New System.Drawing.Size(128, 24)
        Me.CBIsLocalFolder.TabIndex = 5
        Me.CBIsLocalFolder.Text = "Local is a folder"
        '
        'TxtLocal
        '
        Me.TxtLocal.AutoSize = False
        Me.TxtLocal.Location = New System.Drawing.Point(9, 39)
        Me.TxtLocal.Name = "TxtLocal"
        Me.TxtLocal.ReadOnly = True
        Me.TxtLocal.Size = New System.Drawing.Size(321, 23)
        Me.TxtLocal.TabIndex = 27
        Me.TxtLocal.TabStop = False
        Me.TxtLocal.Text = ""
        '
        'LblLocal
        '
        Me.LblLocal.AutoSize = True
        Me.LblLocal.Location = New System.Drawing.Point(7, 19)
        Me.LblLocal.Name = "LblLocal"
        Me.LblLocal.Size = New System.Drawing.Size(94, 16)
        Me.LblLocal.TabIndex = 0
        Me.LblLocal.Text = "Local file or folder"
        '
        'CMBAction
        '
        Me.CMBAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBAction.Items.AddRange(New Object() {"Download", "Download new using snapshot", "Upload", "Upload using log"})
        Me.CMBAction.Location = New System.Drawing.Point(13, 35)
        Me.CMBAction.Name = "CMBAction"
        Me.CMBAction.Size = New System.Drawing.Size(375, 22)
        Me.CMBAction.TabIndex = 0
        '
        'LblAction
        '
        Me.LblAction.AutoSize = True
        Me.LblAction.Location = New System.Drawing.Point(12, 16)
        Me.LblAction.Name = "LblAction"
        Me.LblAction.Size = New System.Drawing.Size(42, 16)
        Me.LblAction.TabIndex = 8
        Me.LblAction.Text = "Action :"
        '
        'TxtTMLogPath
        '
        Me.TxtTMLogPath.Location = New System.Drawing.Point(16, 216)
        Me.TxtTMLogPath.Name = "TxtTMLogPath"
        Me.TxtTMLogPath.ReadOnly = True
        Me.TxtTMLogPath.Size = New System.Drawing.Size(312, 20)
        Me.TxtTMLogPath.TabIndex = 18
        Me.TxtTMLogPath.Text = "This is invisible and required"
        Me.TxtTMLogPath.Visible = False
        '
        'cmbComments
        '
        Me.cmbComments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComments.Location = New System.Drawing.Point(632, 168)
        Me.cmbComments.Name = "cmbComments"
        Me.cmbComments.Size = New System.Drawing.Size(336, 22)
        Me.cmbComments.TabIndex = 9
        '
        'LblName
        '
        Me.LblName.AutoSize = True
        Me.LblName.Location = New System.Drawing.Point(688, 272)
        Me.LblName.Name = "LblName"
        Me.LblName.Size = New System.Drawing.Size(59, 16)
        Me.LblName.TabIndex = 8
        Me.LblName.Text = "Comments"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Txt Files|*.txt"
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.Filter = "All Files|*.*"
        Me.OpenFileDialog2.Multiselect = True
        Me.OpenFileDialog2.RestoreDirectory = True
        '
        'FrmTaskSettings
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(426, 431)
        Me.Controls.Add(Me.TCTaskSettings)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.cmbComments)
        Me.Controls.Add(Me.LblName)
        Me.DockPadding.All = 6
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmTaskSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task settings"
        Me.TCTaskSettings.ResumeLayout(False)
        Me.TPTask.ResumeLayout(False)
        Me.GBSite.ResumeLayout(False)
        Me.TPSchedule.ResumeLayout(False)
        Me.GBMonthly.ResumeLayout(False)
        CType(Me.NUDDayOfMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUDMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBWeekly.ResumeLayout(False)
        CType(Me.NUDWeekly, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDaily.ResumeLayout(False)
        CType(Me.nudDaily, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TPAction.ResumeLayout(False)
        Me.GBAction.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
