Partial Public Class FrmMonths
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
    Friend WithEvents CBJanuary As System.Windows.Forms.CheckBox
    Friend WithEvents CBFebruary As System.Windows.Forms.CheckBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents CBMarch As System.Windows.Forms.CheckBox
    Friend WithEvents CBApril As System.Windows.Forms.CheckBox
    Friend WithEvents CBMay As System.Windows.Forms.CheckBox
    Friend WithEvents CBJune As System.Windows.Forms.CheckBox
    Friend WithEvents CBJuly As System.Windows.Forms.CheckBox
    Friend WithEvents CBAugust As System.Windows.Forms.CheckBox
    Friend WithEvents CBSeptember As System.Windows.Forms.CheckBox
    Friend WithEvents CBOctober As System.Windows.Forms.CheckBox
    Friend WithEvents CBNovember As System.Windows.Forms.CheckBox
    Friend WithEvents CBDecember As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CBJanuary = New System.Windows.Forms.CheckBox
        Me.CBFebruary = New System.Windows.Forms.CheckBox
        Me.CBMarch = New System.Windows.Forms.CheckBox
        Me.CBApril = New System.Windows.Forms.CheckBox
        Me.CBMay = New System.Windows.Forms.CheckBox
        Me.CBJune = New System.Windows.Forms.CheckBox
        Me.CBJuly = New System.Windows.Forms.CheckBox
        Me.CBAugust = New System.Windows.Forms.CheckBox
        Me.CBSeptember = New System.Windows.Forms.CheckBox
        Me.CBOctober = New System.Windows.Forms.CheckBox
        Me.CBNovember = New System.Windows.Forms.CheckBox
        Me.CBDecember = New System.Windows.Forms.CheckBox
        Me.BtnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CBJanuary
        '
        Me.CBJanuary.Checked = True
        Me.CBJanuary.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBJanuary.Location = New System.Drawing.Point(8, 16)
        Me.CBJanuary.Name = "CBJanuary"
        Me.CBJanuary.Size = New System.Drawing.Size(80, 16)
        Me.CBJanuary.TabIndex = 0
        Me.CBJanuary.Text = "January"
        '
        'CBFebruary
        '
        Me.CBFebruary.Checked = True
        Me.CBFebruary.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBFebruary.Location = New System.Drawing.Point(8, 40)
        Me.CBFebruary.Name = "CBFebruary"
        Me.CBFebruary.Size = New System.Drawing.Size(104, 16)
        Me.CBFebruary.TabIndex = 1
        Me.CBFebruary.Text = "February"
        '
        'CBMarch
        '
        Me.CBMarch.Checked = True
        Me.CBMarch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBMarch.Location = New System.Drawing.Point(8, 64)
        Me.CBMarch.Name = "CBMarch"
        Me.CBMarch.Size = New System.Drawing.Size(72, 16)
        Me.CBMarch.TabIndex = 2
        Me.CBMarch.Text = "March"
        '
        'CBApril
        '
        Me.CBApril.Checked = True
        Me.CBApril.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBApril.Location = New System.Drawing.Point(8, 88)
        Me.CBApril.Name = "CBApril"
        Me.CBApril.Size = New System.Drawing.Size(72, 16)
        Me.CBApril.TabIndex = 3
        Me.CBApril.Text = "April"
        '
        'CBMay
        '
        Me.CBMay.Checked = True
        Me.CBMay.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBMay.Location = New System.Drawing.Point(8, 112)
        Me.CBMay.Name = "CBMay"
        Me.CBMay.Size = New System.Drawing.Size(72, 16)
        Me.CBMay.TabIndex = 4
        Me.CBMay.Text = "May"
        '
        'CBJune
        '
        Me.CBJune.Checked = True
        Me.CBJune.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBJune.Location = New System.Drawing.Point(8, 136)
        Me.CBJune.Name = "CBJune"
        Me.CBJune.Size = New System.Drawing.Size(72, 16)
        Me.CBJune.TabIndex = 5
        Me.CBJune.Text = "June"
        '
        'CBJuly
        '
        Me.CBJuly.Checked = True
        Me.CBJuly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBJuly.Location = New System.Drawing.Point(104, 16)
        Me.CBJuly.Name = "CBJuly"
        Me.CBJuly.Size = New System.Drawing.Size(88, 16)
        Me.CBJuly.TabIndex = 6
        Me.CBJuly.Text = "July"
        '
        'CBAugust
        '
        Me.CBAugust.Checked = True
        Me.CBAugust.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBAugust.Location = New System.Drawing.Point(104, 40)
        Me.CBAugust.Name = "CBAugust"
        Me.CBAugust.Size = New System.Drawing.Size(88, 16)
        Me.CBAugust.TabIndex = 7
        Me.CBAugust.Text = "August"
        '
        'CBSeptember
        '
        Me.CBSeptember.Checked = True
        Me.CBSeptember.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBSeptember.Location = New System.Drawing.Point(104, 64)
        Me.CBSeptember.Name = "CBSeptember"
        Me.CBSeptember.Size = New System.Drawing.Size(88, 16)
        Me.CBSeptember.TabIndex = 8
        Me.CBSeptember.Text = "September"
        '
        'CBOctober
        '
        Me.CBOctober.Checked = True
        Me.CBOctober.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBOctober.Location = New System.Drawing.Point(104, 88)
        Me.CBOctober.Name = "CBOctober"
        Me.CBOctober.Size = New System.Drawing.Size(88, 16)
        Me.CBOctober.TabIndex = 9
        Me.CBOctober.Text = "October"
        '
        'CBNovember
        '
        Me.CBNovember.Checked = True
        Me.CBNovember.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBNovember.Location = New System.Drawing.Point(104, 112)
        Me.CBNovember.Name = "CBNovember"
        Me.CBNovember.Size = New System.Drawing.Size(88, 16)
        Me.CBNovember.TabIndex = 10
        Me.CBNovember.Text = "November"
        '
        'CBDecember
        '
        Me.CBDecember.Checked = True
        Me.CBDecember.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBDecember.Location = New System.Drawing.Point(104, 136)
        Me.CBDecember.Name = "CBDecember"
        Me.CBDecember.Size = New System.Drawing.Size(88, 16)
        Me.CBDecember.TabIndex = 11
        Me.CBDecember.Text = "December"
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(200, 16)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 24)
        Me.BtnOk.TabIndex = 12
        Me.BtnOk.Text = "OK"
        '
        'FrmMonths
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 165)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.BtnOk, Me.CBDecember, Me.CBNovember, Me.CBOctober, Me.CBSeptember, Me.CBAugust, Me.CBJuly, Me.CBJune, Me.CBMay, Me.CBApril, Me.CBMarch, Me.CBFebruary, Me.CBJanuary})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMonths"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Months"
        Me.ResumeLayout(False)

    End Sub

End Class
