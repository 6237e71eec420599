<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LblServer As System.Windows.Forms.Label
    Friend WithEvents TxtServer As System.Windows.Forms.TextBox
    Friend WithEvents LblResume As System.Windows.Forms.Label
    Friend WithEvents TxtResume As System.Windows.Forms.TextBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LblServer = New System.Windows.Forms.Label
        Me.TxtServer = New System.Windows.Forms.TextBox
        Me.LblResume = New System.Windows.Forms.Label
        Me.TxtResume = New System.Windows.Forms.TextBox
        Me.BtnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LblServer
        '
        Me.LblServer.ForeColor = System.Drawing.Color.Navy
        Me.LblServer.Location = New System.Drawing.Point(3, 10)
        Me.LblServer.Name = "LblServer"
        Me.LblServer.Size = New System.Drawing.Size(64, 16)
        Me.LblServer.TabIndex = 0
        Me.LblServer.Text = "Server type"
        '
        'TxtServer
        '
        Me.TxtServer.Location = New System.Drawing.Point(67, 8)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(189, 20)
        Me.TxtServer.TabIndex = 1
        Me.TxtServer.Text = ""
        '
        'LblResume
        '
        Me.LblResume.AutoSize = True
        Me.LblResume.ForeColor = System.Drawing.Color.Navy
        Me.LblResume.Location = New System.Drawing.Point(8, 40)
        Me.LblResume.Name = "LblResume"
        Me.LblResume.TabIndex = 2
        Me.LblResume.Text = "Resume supported"
        '
        'TxtResume
        '
        Me.TxtResume.Location = New System.Drawing.Point(109, 39)
        Me.TxtResume.Name = "TxtResume"
        Me.TxtResume.Size = New System.Drawing.Size(35, 20)
        Me.TxtResume.TabIndex = 3
        Me.TxtResume.Text = ""
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(178, 38)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(78, 26)
        Me.BtnOk.TabIndex = 4
        Me.BtnOk.Text = "OK"
        '
        'ServerInfo
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnOk
        Me.ClientSize = New System.Drawing.Size(266, 71)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.TxtResume)
        Me.Controls.Add(Me.LblResume)
        Me.Controls.Add(Me.TxtServer)
        Me.Controls.Add(Me.LblServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ServerInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Server information"
        Me.ResumeLayout(False)

    End Sub

End Class
