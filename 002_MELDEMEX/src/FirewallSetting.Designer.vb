<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FirewallSetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ChkPasvMode As System.Windows.Forms.CheckBox
    Friend WithEvents RBDoNotUseProxy As System.Windows.Forms.RadioButton
    Friend WithEvents RBUseProxy As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtProxyHost As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ChkPasvMode = New System.Windows.Forms.CheckBox
        Me.RBDoNotUseProxy = New System.Windows.Forms.RadioButton
        Me.RBUseProxy = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtProxyHost = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtProxyPort = New System.Windows.Forms.TextBox
        Me.BtnOk = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ChkPasvMode
        '
        Me.ChkPasvMode.Location = New System.Drawing.Point(12, 10)
        Me.ChkPasvMode.Name = "ChkPasvMode"
        Me.ChkPasvMode.Size = New System.Drawing.Size(200, 20)
        Me.ChkPasvMode.TabIndex = 0
        Me.ChkPasvMode.Text = "Use &passive mode (PASV)"
        '
        'RBDoNotUseProxy
        '
        Me.RBDoNotUseProxy.Location = New System.Drawing.Point(12, 38)
        Me.RBDoNotUseProxy.Name = "RBDoNotUseProxy"
        Me.RBDoNotUseProxy.Size = New System.Drawing.Size(200, 20)
        Me.RBDoNotUseProxy.TabIndex = 1
        Me.RBDoNotUseProxy.Text = "&Do not use a proxy"
        '
        'RBUseProxy
        '
        Me.RBUseProxy.Location = New System.Drawing.Point(12, 60)
        Me.RBUseProxy.Name = "RBUseProxy"
        Me.RBUseProxy.Size = New System.Drawing.Size(200, 20)
        Me.RBUseProxy.TabIndex = 2
        Me.RBUseProxy.Text = "&Use FTP proxy (USER user@host)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(28, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "&Host:"
        '
        'TxtProxyHost
        '
        Me.TxtProxyHost.Location = New System.Drawing.Point(70, 86)
        Me.TxtProxyHost.Name = "TxtProxyHost"
        Me.TxtProxyHost.Size = New System.Drawing.Size(130, 20)
        Me.TxtProxyHost.TabIndex = 4
        Me.TxtProxyHost.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(206, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "P&ort:"
        '
        'TxtProxyPort
        '
        Me.TxtProxyPort.Location = New System.Drawing.Point(240, 86)
        Me.TxtProxyPort.Name = "TxtProxyPort"
        Me.TxtProxyPort.Size = New System.Drawing.Size(50, 20)
        Me.TxtProxyPort.TabIndex = 6
        Me.TxtProxyPort.Text = ""
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(140, 118)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(72, 25)
        Me.BtnOk.TabIndex = 7
        Me.BtnOk.Text = "&Ok"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(218, 118)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(72, 25)
        Me.BtnCancel.TabIndex = 8
        Me.BtnCancel.Text = "&Cancel"
        '
        'FirewallSetting
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(302, 152)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.TxtProxyPort)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtProxyHost)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RBUseProxy)
        Me.Controls.Add(Me.RBDoNotUseProxy)
        Me.Controls.Add(Me.ChkPasvMode)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FirewallSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Firewall Settings"
        Me.ResumeLayout(False)

    End Sub

End Class
