Option Strict Off
Option Explicit On
Partial Class DirectoryInfo
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
        MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
        MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents LblDir As System.Windows.Forms.Label
	Friend WithEvents LblDirValue As System.Windows.Forms.Label
	Friend WithEvents LblTSize As System.Windows.Forms.Label
	Friend WithEvents LblTFiles As System.Windows.Forms.Label
	Friend WithEvents LblTDirs As System.Windows.Forms.Label
	Friend WithEvents LblSSize As System.Windows.Forms.Label
	Friend WithEvents LblSelFiles As System.Windows.Forms.Label
	Friend WithEvents LblSelDirs As System.Windows.Forms.Label
	Friend WithEvents LblTSizeValue As System.Windows.Forms.Label
	Friend WithEvents LblTFilesValue As System.Windows.Forms.Label
	Friend WithEvents LblTDirsValue As System.Windows.Forms.Label
	Friend WithEvents LblSSizeValue As System.Windows.Forms.Label
	Friend WithEvents LblSelFilesvalue As System.Windows.Forms.Label
	Friend WithEvents LblSelDirsValue As System.Windows.Forms.Label
	Friend WithEvents BtnOk As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LblDir = New System.Windows.Forms.Label()
        Me.LblDirValue = New System.Windows.Forms.Label()
        Me.LblTSize = New System.Windows.Forms.Label()
        Me.LblTFiles = New System.Windows.Forms.Label()
        Me.LblTDirs = New System.Windows.Forms.Label()
        Me.LblSSize = New System.Windows.Forms.Label()
        Me.LblSelFiles = New System.Windows.Forms.Label()
        Me.LblSelDirs = New System.Windows.Forms.Label()
        Me.LblTSizeValue = New System.Windows.Forms.Label()
        Me.LblTFilesValue = New System.Windows.Forms.Label()
        Me.LblTDirsValue = New System.Windows.Forms.Label()
        Me.LblSSizeValue = New System.Windows.Forms.Label()
        Me.LblSelFilesvalue = New System.Windows.Forms.Label()
        Me.LblSelDirsValue = New System.Windows.Forms.Label()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblDir
        '
        Me.LblDir.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDir.ForeColor = System.Drawing.Color.Navy
        Me.LblDir.Location = New System.Drawing.Point(10, 10)
        Me.LblDir.Name = "LblDir"
        Me.LblDir.Size = New System.Drawing.Size(56, 16)
        Me.LblDir.TabIndex = 0
        Me.LblDir.Text = "Directory:"
        '
        'LblDirValue
        '
        Me.LblDirValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDirValue.ForeColor = System.Drawing.Color.Navy
        Me.LblDirValue.Location = New System.Drawing.Point(72, 9)
        Me.LblDirValue.Name = "LblDirValue"
        Me.LblDirValue.Size = New System.Drawing.Size(208, 15)
        Me.LblDirValue.TabIndex = 1
        '
        'LblTSize
        '
        Me.LblTSize.ForeColor = System.Drawing.Color.Navy
        Me.LblTSize.Location = New System.Drawing.Point(10, 36)
        Me.LblTSize.Name = "LblTSize"
        Me.LblTSize.Size = New System.Drawing.Size(112, 16)
        Me.LblTSize.TabIndex = 2
        Me.LblTSize.Text = "Total size"
        '
        'LblTFiles
        '
        Me.LblTFiles.ForeColor = System.Drawing.Color.Navy
        Me.LblTFiles.Location = New System.Drawing.Point(10, 54)
        Me.LblTFiles.Name = "LblTFiles"
        Me.LblTFiles.Size = New System.Drawing.Size(112, 16)
        Me.LblTFiles.TabIndex = 3
        Me.LblTFiles.Text = "Total files"
        '
        'LblTDirs
        '
        Me.LblTDirs.ForeColor = System.Drawing.Color.Navy
        Me.LblTDirs.Location = New System.Drawing.Point(10, 70)
        Me.LblTDirs.Name = "LblTDirs"
        Me.LblTDirs.Size = New System.Drawing.Size(112, 16)
        Me.LblTDirs.TabIndex = 4
        Me.LblTDirs.Text = "Total Directories"
        '
        'LblSSize
        '
        Me.LblSSize.ForeColor = System.Drawing.Color.Navy
        Me.LblSSize.Location = New System.Drawing.Point(10, 95)
        Me.LblSSize.Name = "LblSSize"
        Me.LblSSize.Size = New System.Drawing.Size(112, 16)
        Me.LblSSize.TabIndex = 5
        Me.LblSSize.Text = "Selected size"
        '
        'LblSelFiles
        '
        Me.LblSelFiles.ForeColor = System.Drawing.Color.Navy
        Me.LblSelFiles.Location = New System.Drawing.Point(10, 112)
        Me.LblSelFiles.Name = "LblSelFiles"
        Me.LblSelFiles.Size = New System.Drawing.Size(112, 16)
        Me.LblSelFiles.TabIndex = 6
        Me.LblSelFiles.Text = "Selected files"
        '
        'LblSelDirs
        '
        Me.LblSelDirs.ForeColor = System.Drawing.Color.Navy
        Me.LblSelDirs.Location = New System.Drawing.Point(10, 128)
        Me.LblSelDirs.Name = "LblSelDirs"
        Me.LblSelDirs.Size = New System.Drawing.Size(112, 16)
        Me.LblSelDirs.TabIndex = 7
        Me.LblSelDirs.Text = "Selected Directories"
        '
        'LblTSizeValue
        '
        Me.LblTSizeValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTSizeValue.ForeColor = System.Drawing.Color.Navy
        Me.LblTSizeValue.Location = New System.Drawing.Point(127, 36)
        Me.LblTSizeValue.Name = "LblTSizeValue"
        Me.LblTSizeValue.Size = New System.Drawing.Size(152, 16)
        Me.LblTSizeValue.TabIndex = 8
        '
        'LblTFilesValue
        '
        Me.LblTFilesValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTFilesValue.ForeColor = System.Drawing.Color.Navy
        Me.LblTFilesValue.Location = New System.Drawing.Point(127, 54)
        Me.LblTFilesValue.Name = "LblTFilesValue"
        Me.LblTFilesValue.Size = New System.Drawing.Size(152, 16)
        Me.LblTFilesValue.TabIndex = 9
        '
        'LblTDirsValue
        '
        Me.LblTDirsValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTDirsValue.ForeColor = System.Drawing.Color.Navy
        Me.LblTDirsValue.Location = New System.Drawing.Point(127, 70)
        Me.LblTDirsValue.Name = "LblTDirsValue"
        Me.LblTDirsValue.Size = New System.Drawing.Size(152, 16)
        Me.LblTDirsValue.TabIndex = 10
        '
        'LblSSizeValue
        '
        Me.LblSSizeValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSSizeValue.ForeColor = System.Drawing.Color.Navy
        Me.LblSSizeValue.Location = New System.Drawing.Point(127, 95)
        Me.LblSSizeValue.Name = "LblSSizeValue"
        Me.LblSSizeValue.Size = New System.Drawing.Size(152, 16)
        Me.LblSSizeValue.TabIndex = 11
        '
        'LblSelFilesvalue
        '
        Me.LblSelFilesvalue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSelFilesvalue.ForeColor = System.Drawing.Color.Navy
        Me.LblSelFilesvalue.Location = New System.Drawing.Point(127, 112)
        Me.LblSelFilesvalue.Name = "LblSelFilesvalue"
        Me.LblSelFilesvalue.Size = New System.Drawing.Size(152, 16)
        Me.LblSelFilesvalue.TabIndex = 12
        '
        'LblSelDirsValue
        '
        Me.LblSelDirsValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSelDirsValue.ForeColor = System.Drawing.Color.Navy
        Me.LblSelDirsValue.Location = New System.Drawing.Point(127, 128)
        Me.LblSelDirsValue.Name = "LblSelDirsValue"
        Me.LblSelDirsValue.Size = New System.Drawing.Size(152, 16)
        Me.LblSelDirsValue.TabIndex = 13
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(210, 120)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 14
        Me.BtnOk.Text = "OK"
        '
        'DirectoryInfo
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnOk
        Me.ClientSize = New System.Drawing.Size(298, 151)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.LblSelDirsValue)
        Me.Controls.Add(Me.LblSelFilesvalue)
        Me.Controls.Add(Me.LblSSizeValue)
        Me.Controls.Add(Me.LblTDirsValue)
        Me.Controls.Add(Me.LblTFilesValue)
        Me.Controls.Add(Me.LblTSizeValue)
        Me.Controls.Add(Me.LblSelDirs)
        Me.Controls.Add(Me.LblSelFiles)
        Me.Controls.Add(Me.LblSSize)
        Me.Controls.Add(Me.LblTDirs)
        Me.Controls.Add(Me.LblTFiles)
        Me.Controls.Add(Me.LblTSize)
        Me.Controls.Add(Me.LblDirValue)
        Me.Controls.Add(Me.LblDir)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DirectoryInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DirectoryInfo"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
