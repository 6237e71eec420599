Partial Class FrmAdvanced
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
	Friend WithEvents CBEndDate As System.Windows.Forms.CheckBox
	Friend WithEvents DTPEndDate As System.Windows.Forms.DateTimePicker
	Friend WithEvents GBRepeat As System.Windows.Forms.GroupBox
	Friend WithEvents CBRepeat As System.Windows.Forms.CheckBox
	Friend WithEvents NUDEvery As System.Windows.Forms.NumericUpDown
	Friend WithEvents CMBIntervals As System.Windows.Forms.ComboBox
	Friend WithEvents LblEvery As System.Windows.Forms.Label
	Friend WithEvents LblUntil As System.Windows.Forms.Label
	Friend WithEvents DTPUntilTime As System.Windows.Forms.DateTimePicker
	Friend WithEvents BtnOk As System.Windows.Forms.Button
	Friend WithEvents lblNextDay As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.CBEndDate = New System.Windows.Forms.CheckBox
		Me.DTPEndDate = New System.Windows.Forms.DateTimePicker
		Me.GBRepeat = New System.Windows.Forms.GroupBox
		Me.lblNextDay = New System.Windows.Forms.Label
		Me.DTPUntilTime = New System.Windows.Forms.DateTimePicker
		Me.LblUntil = New System.Windows.Forms.Label
		Me.LblEvery = New System.Windows.Forms.Label
		Me.CMBIntervals = New System.Windows.Forms.ComboBox
		Me.NUDEvery = New System.Windows.Forms.NumericUpDown
		Me.CBRepeat = New System.Windows.Forms.CheckBox
		Me.BtnOk = New System.Windows.Forms.Button
		Me.GBRepeat.SuspendLayout()
		CType(Me.NUDEvery, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'CBEndDate
		'
		Me.CBEndDate.Location = New System.Drawing.Point(8, 15)
		Me.CBEndDate.Name = "CBEndDate"
		Me.CBEndDate.Size = New System.Drawing.Size(80, 16)
		Me.CBEndDate.TabIndex = 0
		Me.CBEndDate.Text = "End date"
		'
		'DTPEndDate
		'
		Me.DTPEndDate.Enabled = False
		Me.DTPEndDate.Location = New System.Drawing.Point(92, 13)
		Me.DTPEndDate.Name = "DTPEndDate"
		Me.DTPEndDate.Size = New System.Drawing.Size(223, 20)
		Me.DTPEndDate.TabIndex = 1
		'
		'GBRepeat
		'
		Me.GBRepeat.Controls.Add(Me.lblNextDay)
		Me.GBRepeat.Controls.Add(Me.DTPUntilTime)
		Me.GBRepeat.Controls.Add(Me.LblUntil)
		Me.GBRepeat.Controls.Add(Me.LblEvery)
		Me.GBRepeat.Controls.Add(Me.CMBIntervals)
		Me.GBRepeat.Controls.Add(Me.NUDEvery)
		Me.GBRepeat.Enabled = False
		Me.GBRepeat.Location = New System.Drawing.Point(8, 48)
		Me.GBRepeat.Name = "GBRepeat"
		Me.GBRepeat.Size = New System.Drawing.Size(320, 104)
		Me.GBRepeat.TabIndex = 2
		Me.GBRepeat.TabStop = False
		'
		'lblNextDay
		'
		Me.lblNextDay.AutoSize = True
		Me.lblNextDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNextDay.Location = New System.Drawing.Point(232, 72)
		Me.lblNextDay.Name = "lblNextDay"
		Me.lblNextDay.Size = New System.Drawing.Size(51, 16)
		Me.lblNextDay.TabIndex = 10
		Me.lblNextDay.Text = "Next day"
		Me.lblNextDay.Visible = False
		'
		'DTPUntilTime
		'
		Me.DTPUntilTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
		Me.DTPUntilTime.Location = New System.Drawing.Point(96, 69)
		Me.DTPUntilTime.Name = "DTPUntilTime"
		Me.DTPUntilTime.ShowUpDown = True
		Me.DTPUntilTime.Size = New System.Drawing.Size(128, 20)
		Me.DTPUntilTime.TabIndex = 9
		'
		'LblUntil
		'
		Me.LblUntil.Location = New System.Drawing.Point(16, 69)
		Me.LblUntil.Name = "LblUntil"
		Me.LblUntil.Size = New System.Drawing.Size(64, 24)
		Me.LblUntil.TabIndex = 4
		Me.LblUntil.Text = "Until time"
		'
		'LblEvery
		'
		Me.LblEvery.Location = New System.Drawing.Point(16, 29)
		Me.LblEvery.Name = "LblEvery"
		Me.LblEvery.Size = New System.Drawing.Size(64, 24)
		Me.LblEvery.TabIndex = 3
		Me.LblEvery.Text = "Every"
		'
		'CMBIntervals
		'
		Me.CMBIntervals.BackColor = System.Drawing.SystemColors.Control
		Me.CMBIntervals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CMBIntervals.Items.AddRange(New Object() {"Seconds", "Minutes", "Hours"})
		Me.CMBIntervals.Location = New System.Drawing.Point(168, 29)
		Me.CMBIntervals.Name = "CMBIntervals"
		Me.CMBIntervals.Size = New System.Drawing.Size(128, 21)
		Me.CMBIntervals.TabIndex = 2
		'
		'NUDEvery
		'
		Me.NUDEvery.BackColor = System.Drawing.SystemColors.Control
		Me.NUDEvery.Location = New System.Drawing.Point(96, 29)
		Me.NUDEvery.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
		Me.NUDEvery.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.NUDEvery.Name = "NUDEvery"
		Me.NUDEvery.Size = New System.Drawing.Size(48, 20)
		Me.NUDEvery.TabIndex = 1
		Me.NUDEvery.Value = New Decimal(New Integer() {10, 0, 0, 0})
		'
		'CBRepeat
		'
		Me.CBRepeat.Location = New System.Drawing.Point(24, 47)
		Me.CBRepeat.Name = "CBRepeat"
		Me.CBRepeat.Size = New System.Drawing.Size(64, 17)
		Me.CBRepeat.TabIndex = 3
		Me.CBRepeat.Text = "Repeat"
		'
		'BtnOk
		'
		Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.BtnOk.Location = New System.Drawing.Point(240, 158)
		Me.BtnOk.Name = "BtnOk"
		Me.BtnOk.Size = New System.Drawing.Size(88, 24)
		Me.BtnOk.TabIndex = 4
		Me.BtnOk.Text = "OK"
		'
		'FrmAdvanced
		'
		Me.AcceptButton = Me.BtnOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(336, 192)
		Me.Controls.Add(Me.BtnOk)
		Me.Controls.Add(Me.CBRepeat)
		Me.Controls.Add(Me.GBRepeat)
		Me.Controls.Add(Me.DTPEndDate)
		Me.Controls.Add(Me.CBEndDate)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmAdvanced"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Advanced properties"
		Me.GBRepeat.ResumeLayout(False)
		CType(Me.NUDEvery, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
