Partial Class FrmRemotePath
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtRemote As System.Windows.Forms.TextBox
    Friend WithEvents CBIsRemoteFolder As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CmbChoose As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents Cmblevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents Cmbunits As System.Windows.Forms.ComboBox
    Friend WithEvents Grpdelay As System.Windows.Forms.GroupBox
    Friend WithEvents TimeCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents ActionType As System.Windows.Forms.Label
    Friend WithEvents TxtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LocalDateTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents ServerDateTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents ChkDelay As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BtnRemoteSelect As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CBIsRemoteFolder = New System.Windows.Forms.CheckBox
        Me.TxtRemote = New System.Windows.Forms.TextBox
        Me.ActionType = New System.Windows.Forms.Label
        Me.Grpdelay = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ServerDateTime = New System.Windows.Forms.DateTimePicker
        Me.LocalDateTime = New System.Windows.Forms.DateTimePicker
        Me.Cmbunits = New System.Windows.Forms.ComboBox
        Me.TimeCount = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lbl = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Cmblevel = New System.Windows.Forms.NumericUpDown
        Me.CmbChoose = New System.Windows.Forms.ComboBox
        Me.TxtComment = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BtnOk = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.ChkDelay = New System.Windows.Forms.CheckBox
        Me.BtnRemoteSelect = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.Grpdelay.SuspendLayout()
        CType(Me.TimeCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Cmblevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.BtnRemoteSelect)
        Me.GroupBox1.Controls.Add(Me.CBIsRemoteFolder)
        Me.GroupBox1.Controls.Add(Me.TxtRemote)
        Me.GroupBox1.Controls.Add(Me.ActionType)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(314, 70)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Remote Path "
        '
        'CBIsRemoteFolder
        '
        Me.CBIsRemoteFolder.Location = New System.Drawing.Point(16, 48)
        Me.CBIsRemoteFolder.Name = "CBIsRemoteFolder"
        Me.CBIsRemoteFolder.Size = New System.Drawing.Size(111, 16)
        Me.CBIsRemoteFolder.TabIndex = 1
        Me.CBIsRemoteFolder.Text = "Remote is folder"
        '
        'TxtRemote
        '
        Me.TxtRemote.AutoSize = False
        Me.TxtRemote.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtRemote.Location = New System.Drawing.Point(16, 24)
        Me.TxtRemote.Name = "TxtRemote"
        Me.TxtRemote.Size = New System.Drawing.Size(256, 18)
        Me.TxtRemote.TabIndex = 0
        Me.TxtRemote.Text = ""
        '
        'ActionType
        '
        Me.ActionType.Location = New System.Drawing.Point(24, 64)
        Me.ActionType.Name = "ActionType"
        Me.ActionType.Size = New System.Drawing.Size(8, 8)
        Me.ActionType.TabIndex = 9
        Me.ActionType.Visible = False
        '
        'Grpdelay
        '
        Me.Grpdelay.BackColor = System.Drawing.SystemColors.Control
        Me.Grpdelay.Controls.Add(Me.Label4)
        Me.Grpdelay.Controls.Add(Me.Label3)
        Me.Grpdelay.Controls.Add(Me.Label2)
        Me.Grpdelay.Controls.Add(Me.ServerDateTime)
        Me.Grpdelay.Controls.Add(Me.LocalDateTime)
        Me.Grpdelay.Controls.Add(Me.Cmbunits)
        Me.Grpdelay.Controls.Add(Me.TimeCount)
        Me.Grpdelay.Location = New System.Drawing.Point(6, 85)
        Me.Grpdelay.Name = "Grpdelay"
        Me.Grpdelay.Size = New System.Drawing.Size(314, 123)
        Me.Grpdelay.TabIndex = 1
        Me.Grpdelay.TabStop = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(102, 23)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Delay"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 24)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Remote time"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Local time"
        '
        'ServerDateTime
        '
        Me.ServerDateTime.CustomFormat = " ddd, MMM dd yyyy hh:mm:ss tt"
        Me.ServerDateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.ServerDateTime.Location = New System.Drawing.Point(120, 57)
        Me.ServerDateTime.Name = "ServerDateTime"
        Me.ServerDateTime.Size = New System.Drawing.Size(184, 20)
        Me.ServerDateTime.TabIndex = 3
        '
        'LocalDateTime
        '
        Me.LocalDateTime.CustomFormat = " ddd, MMM dd yyyy hh:mm:ss tt"
        Me.LocalDateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.LocalDateTime.Location = New System.Drawing.Point(120, 25)
        Me.LocalDateTime.Name = "LocalDateTime"
        Me.LocalDateTime.Size = New System.Drawing.Size(184, 20)
        Me.LocalDateTime.TabIndex = 2
        '
        'Cmbunits
        '
        Me.Cmbunits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmbunits.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmbunits.Items.AddRange(New Object() {"Minutes", "Hours"})
        Me.Cmbunits.Location = New System.Drawing.Point(184, 88)
        Me.Cmbunits.Name = "Cmbunits"
        Me.Cmbunits.Size = New System.Drawing.Size(121, 23)
        Me.Cmbunits.TabIndex = 1
        '
        'TimeCount
        '
        Me.TimeCount.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeCount.Location = New System.Drawing.Point(120, 88)
        Me.TimeCount.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.TimeCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TimeCount.Name = "TimeCount"
        Me.TimeCount.Size = New System.Drawing.Size(61, 21)
        Me.TimeCount.TabIndex = 0
        Me.TimeCount.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.lbl)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Cmblevel)
        Me.GroupBox3.Controls.Add(Me.CmbChoose)
        Me.GroupBox3.Controls.Add(Me.TxtComment)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 212)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(314, 72)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'lbl
        '
        Me.lbl.Location = New System.Drawing.Point(186, 19)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(112, 13)
        Me.lbl.TabIndex = 6
        Me.lbl.Text = "Folder name"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Download to the following folder"
        '
        'Cmblevel
        '
        Me.Cmblevel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmblevel.Location = New System.Drawing.Point(189, 42)
        Me.Cmblevel.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.Cmblevel.Name = "Cmblevel"
        Me.Cmblevel.Size = New System.Drawing.Size(54, 21)
        Me.Cmblevel.TabIndex = 1
        '
        'CmbChoose
        '
        Me.CmbChoose.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbChoose.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbChoose.Items.AddRange(New Object() {"               - - ", "Root folder from the remote site", "Comments"})
        Me.CmbChoose.Location = New System.Drawing.Point(16, 40)
        Me.CmbChoose.Name = "CmbChoose"
        Me.CmbChoose.Size = New System.Drawing.Size(152, 23)
        Me.CmbChoose.TabIndex = 0
        '
        'TxtComment
        '
        Me.TxtComment.Location = New System.Drawing.Point(187, 40)
        Me.TxtComment.Name = "TxtComment"
        Me.TxtComment.TabIndex = 0
        Me.TxtComment.Text = ""
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Location = New System.Drawing.Point(0, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(328, 288)
        Me.Panel1.TabIndex = 5
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(184, 304)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(64, 28)
        Me.BtnOk.TabIndex = 3
        Me.BtnOk.Text = "OK"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnCancel.Location = New System.Drawing.Point(256, 304)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(64, 28)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "Cancel"
        '
        'ChkDelay
        '
        Me.ChkDelay.BackColor = System.Drawing.SystemColors.Control
        Me.ChkDelay.Location = New System.Drawing.Point(22, 83)
        Me.ChkDelay.Name = "ChkDelay"
        Me.ChkDelay.Size = New System.Drawing.Size(208, 19)
        Me.ChkDelay.TabIndex = 8
        Me.ChkDelay.Text = "Delay download by file created time"
        '
        'BtnRemoteSelect
        '
        Me.BtnRemoteSelect.Location = New System.Drawing.Point(280, 24)
        Me.BtnRemoteSelect.Name = "BtnRemoteSelect"
        Me.BtnRemoteSelect.Size = New System.Drawing.Size(24, 16)
        Me.BtnRemoteSelect.TabIndex = 10
        Me.BtnRemoteSelect.Text = "--"
        '
        'FrmRemotePath
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(330, 335)
        Me.Controls.Add(Me.ChkDelay)
        Me.Controls.Add(Me.Grpdelay)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRemotePath"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Set Remote Path"
        Me.GroupBox1.ResumeLayout(False)
        Me.Grpdelay.ResumeLayout(False)
        CType(Me.TimeCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.Cmblevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
