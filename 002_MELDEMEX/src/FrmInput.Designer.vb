<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInput
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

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
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TxtResult = New System.Windows.Forms.TextBox
        Me.TxtMessage = New System.Windows.Forms.Label
        Me.BtnOK = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.TxtResult1 = New System.Windows.Forms.TextBox
        Me.lPassword = New System.Windows.Forms.Label
        Me.lConfirmPassword = New System.Windows.Forms.Label
        Me.BtnForgotPassword = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TxtResult
        '
        Me.TxtResult.Location = New System.Drawing.Point(112, 50)
        Me.TxtResult.Name = "TxtResult"
        Me.TxtResult.Size = New System.Drawing.Size(184, 20)
        Me.TxtResult.TabIndex = 2
        Me.TxtResult.Text = ""
        '
        'TxtMessage
        '
        Me.TxtMessage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMessage.Location = New System.Drawing.Point(8, 10)
        Me.TxtMessage.Name = "TxtMessage"
        Me.TxtMessage.Size = New System.Drawing.Size(280, 32)
        Me.TxtMessage.TabIndex = 0
        '
        'BtnOK
        '
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.Enabled = False
        Me.BtnOK.Location = New System.Drawing.Point(160, 106)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(72, 25)
        Me.BtnOK.TabIndex = 5
        Me.BtnOK.Text = "&Ok"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(240, 106)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(72, 25)
        Me.BtnCancel.TabIndex = 6
        Me.BtnCancel.Text = "&Cancel"
        '
        'TxtResult1
        '
        Me.TxtResult1.Location = New System.Drawing.Point(112, 73)
        Me.TxtResult1.Name = "TxtResult1"
        Me.TxtResult1.Size = New System.Drawing.Size(184, 20)
        Me.TxtResult1.TabIndex = 4
        Me.TxtResult1.Text = ""
        Me.TxtResult1.Visible = False
        '
        'lPassword
        '
        Me.lPassword.Location = New System.Drawing.Point(8, 50)
        Me.lPassword.Name = "lPassword"
        Me.lPassword.Size = New System.Drawing.Size(64, 16)
        Me.lPassword.TabIndex = 1
        Me.lPassword.Text = "&Password"
        '
        'lConfirmPassword
        '
        Me.lConfirmPassword.Location = New System.Drawing.Point(8, 73)
        Me.lConfirmPassword.Name = "lConfirmPassword"
        Me.lConfirmPassword.Size = New System.Drawing.Size(104, 16)
        Me.lConfirmPassword.TabIndex = 3
        Me.lConfirmPassword.Text = "&Confirm Password"
        Me.lConfirmPassword.Visible = False
        '
        'BtnForgotPassword
        '
        Me.BtnForgotPassword.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.BtnForgotPassword.Location = New System.Drawing.Point(8, 107)
        Me.BtnForgotPassword.Name = "BtnForgotPassword"
        Me.BtnForgotPassword.Size = New System.Drawing.Size(144, 25)
        Me.BtnForgotPassword.TabIndex = 7
        Me.BtnForgotPassword.Text = "Forgot Password"
        Me.BtnForgotPassword.Visible = False
        '
        'FrmInput
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(322, 144)
        Me.Controls.Add(Me.BtnForgotPassword)
        Me.Controls.Add(Me.lConfirmPassword)
        Me.Controls.Add(Me.lPassword)
        Me.Controls.Add(Me.TxtResult1)
        Me.Controls.Add(Me.TxtMessage)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.TxtResult)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmInput"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CoreFTP"
        Me.ResumeLayout(False)

    End Sub

#End Region
    Friend WithEvents TxtResult As System.Windows.Forms.TextBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents TxtMessage As System.Windows.Forms.Label
    Friend WithEvents TxtResult1 As System.Windows.Forms.TextBox
    Friend WithEvents lPassword As System.Windows.Forms.Label
    Friend WithEvents lConfirmPassword As System.Windows.Forms.Label
    Friend WithEvents BtnForgotPassword As System.Windows.Forms.Button


End Class
