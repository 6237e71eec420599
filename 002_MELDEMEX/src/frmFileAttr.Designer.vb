<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFileAttr
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LblList As System.Windows.Forms.Label
    Friend WithEvents GrbOwner As System.Windows.Forms.GroupBox
    Friend WithEvents GrbGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GrbPublic As System.Windows.Forms.GroupBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Public WithEvents ChOExecute As System.Windows.Forms.CheckBox
    Friend WithEvents ChOWrite As System.Windows.Forms.CheckBox
    Friend WithEvents ChORead As System.Windows.Forms.CheckBox
    Friend WithEvents ChGExecute As System.Windows.Forms.CheckBox
    Friend WithEvents ChGWrite As System.Windows.Forms.CheckBox
    Friend WithEvents ChGRead As System.Windows.Forms.CheckBox
    Friend WithEvents ChPExecute As System.Windows.Forms.CheckBox
    Friend WithEvents ChPWrite As System.Windows.Forms.CheckBox
    Friend WithEvents ChPRead As System.Windows.Forms.CheckBox
    Public WithEvents ChArray As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Friend WithEvents TxtAttr As System.Windows.Forms.TextBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Il peut être modifié à l'aide du Concepteur Windows Form.  
    'Ne pas le modifier à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LblList = New System.Windows.Forms.Label
        Me.GrbOwner = New System.Windows.Forms.GroupBox
        Me.ChOExecute = New System.Windows.Forms.CheckBox
        Me.ChOWrite = New System.Windows.Forms.CheckBox
        Me.ChORead = New System.Windows.Forms.CheckBox
        Me.GrbGroup = New System.Windows.Forms.GroupBox
        Me.ChGExecute = New System.Windows.Forms.CheckBox
        Me.ChGWrite = New System.Windows.Forms.CheckBox
        Me.ChGRead = New System.Windows.Forms.CheckBox
        Me.GrbPublic = New System.Windows.Forms.GroupBox
        Me.ChPExecute = New System.Windows.Forms.CheckBox
        Me.ChPWrite = New System.Windows.Forms.CheckBox
        Me.ChPRead = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtAttr = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.BtnOk = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.ChArray = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.GrbOwner.SuspendLayout()
        Me.GrbGroup.SuspendLayout()
        Me.GrbPublic.SuspendLayout()
        CType(Me.ChArray, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblList
        '
        Me.LblList.Location = New System.Drawing.Point(16, 10)
        Me.LblList.Name = "LblList"
        Me.LblList.Size = New System.Drawing.Size(264, 28)
        Me.LblList.TabIndex = 0
        Me.LblList.Text = "Please select the new attributes for the directory"
        '
        'GrbOwner
        '
        Me.GrbOwner.Controls.Add(Me.ChOExecute)
        Me.GrbOwner.Controls.Add(Me.ChOWrite)
        Me.GrbOwner.Controls.Add(Me.ChORead)
        Me.GrbOwner.Location = New System.Drawing.Point(12, 41)
        Me.GrbOwner.Name = "GrbOwner"
        Me.GrbOwner.Size = New System.Drawing.Size(276, 44)
        Me.GrbOwner.TabIndex = 1
        Me.GrbOwner.TabStop = False
        Me.GrbOwner.Text = "Owner permissions"
        '
        'ChOExecute
        '
        Me.ChArray.SetIndex(Me.ChOExecute, CType(2, Short))
        Me.ChOExecute.Location = New System.Drawing.Point(193, 18)
        Me.ChOExecute.Name = "ChOExecute"
        Me.ChOExecute.Size = New System.Drawing.Size(64, 16)
        Me.ChOExecute.TabIndex = 2
        Me.ChOExecute.Text = "Execute"
        '
        'ChOWrite
        '
        Me.ChArray.SetIndex(Me.ChOWrite, CType(1, Short))
        Me.ChOWrite.Location = New System.Drawing.Point(106, 18)
        Me.ChOWrite.Name = "ChOWrite"
        Me.ChOWrite.Size = New System.Drawing.Size(50, 14)
        Me.ChOWrite.TabIndex = 1
        Me.ChOWrite.Text = "Write"
        '
        'ChORead
        '
        Me.ChORead.Checked = True
        Me.ChORead.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChArray.SetIndex(Me.ChORead, CType(0, Short))
        Me.ChORead.Location = New System.Drawing.Point(19, 18)
        Me.ChORead.Name = "ChORead"
        Me.ChORead.Size = New System.Drawing.Size(50, 18)
        Me.ChORead.TabIndex = 0
        Me.ChORead.Text = "Read"
        '
        'GrbGroup
        '
        Me.GrbGroup.Controls.Add(Me.ChGExecute)
        Me.GrbGroup.Controls.Add(Me.ChGWrite)
        Me.GrbGroup.Controls.Add(Me.ChGRead)
        Me.GrbGroup.Location = New System.Drawing.Point(12, 93)
        Me.GrbGroup.Name = "GrbGroup"
        Me.GrbGroup.Size = New System.Drawing.Size(276, 44)
        Me.GrbGroup.TabIndex = 2
        Me.GrbGroup.TabStop = False
        Me.GrbGroup.Text = "Group permissions"
        '
        'ChGExecute
        '
        Me.ChArray.SetIndex(Me.ChGExecute, CType(5, Short))
        Me.ChGExecute.Location = New System.Drawing.Point(193, 18)
        Me.ChGExecute.Name = "ChGExecute"
        Me.ChGExecute.Size = New System.Drawing.Size(64, 16)
        Me.ChGExecute.TabIndex = 2
        Me.ChGExecute.Text = "Execute"
        '
        'ChGWrite
        '
        Me.ChArray.SetIndex(Me.ChGWrite, CType(4, Short))
        Me.ChGWrite.Location = New System.Drawing.Point(106, 18)
        Me.ChGWrite.Name = "ChGWrite"
        Me.ChGWrite.Size = New System.Drawing.Size(50, 14)
        Me.ChGWrite.TabIndex = 1
        Me.ChGWrite.Text = "Write"
        '
        'ChGRead
        '
        Me.ChArray.SetIndex(Me.ChGRead, CType(3, Short))
        Me.ChGRead.Location = New System.Drawing.Point(19, 18)
        Me.ChGRead.Name = "ChGRead"
        Me.ChGRead.Size = New System.Drawing.Size(50, 18)
        Me.ChGRead.TabIndex = 0
        Me.ChGRead.Text = "Read"
        '
        'GrbPublic
        '
        Me.GrbPublic.Controls.Add(Me.ChPExecute)
        Me.GrbPublic.Controls.Add(Me.ChPWrite)
        Me.GrbPublic.Controls.Add(Me.ChPRead)
        Me.GrbPublic.Location = New System.Drawing.Point(12, 145)
        Me.GrbPublic.Name = "GrbPublic"
        Me.GrbPublic.Size = New System.Drawing.Size(276, 44)
        Me.GrbPublic.TabIndex = 3
        Me.GrbPublic.TabStop = False
        Me.GrbPublic.Text = "Public permissions"
        '
        'ChPExecute
        '
        Me.ChArray.SetIndex(Me.ChPExecute, CType(8, Short))
        Me.ChPExecute.Location = New System.Drawing.Point(193, 18)
        Me.ChPExecute.Name = "ChPExecute"
        Me.ChPExecute.Size = New System.Drawing.Size(64, 16)
        Me.ChPExecute.TabIndex = 2
        Me.ChPExecute.Text = "Execute"
        '
        'ChPWrite
        '
        Me.ChArray.SetIndex(Me.ChPWrite, CType(7, Short))
        Me.ChPWrite.Location = New System.Drawing.Point(106, 18)
        Me.ChPWrite.Name = "ChPWrite"
        Me.ChPWrite.Size = New System.Drawing.Size(50, 14)
        Me.ChPWrite.TabIndex = 1
        Me.ChPWrite.Text = "Write"
        '
        'ChPRead
        '
        Me.ChArray.SetIndex(Me.ChPRead, CType(6, Short))
        Me.ChPRead.Location = New System.Drawing.Point(19, 18)
        Me.ChPRead.Name = "ChPRead"
        Me.ChPRead.Size = New System.Drawing.Size(50, 18)
        Me.ChPRead.TabIndex = 0
        Me.ChPRead.Text = "Read"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 202)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 18)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Numeric value:"
        '
        'TxtAttr
        '
        Me.TxtAttr.Location = New System.Drawing.Point(91, 200)
        Me.TxtAttr.MaxLength = 4
        Me.TxtAttr.Name = "TxtAttr"
        Me.TxtAttr.Size = New System.Drawing.Size(48, 22)
        Me.TxtAttr.TabIndex = 5
        Me.TxtAttr.Text = "000"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(147, 196)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(138, 30)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "(x = attribute not the same for all selected files)"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 230)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(296, 32)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Please note that not all servers understand this command. This command is mostly " & _
            "used by UNIX servers"
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(68, 271)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.TabIndex = 8
        Me.BtnOk.Text = "Ok"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(162, 271)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.TabIndex = 9
        Me.BtnCancel.Text = "Cancel"
        '
        'FrmFileAttr
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(304, 307)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TxtAttr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GrbPublic)
        Me.Controls.Add(Me.GrbGroup)
        Me.Controls.Add(Me.GrbOwner)
        Me.Controls.Add(Me.LblList)
        Me.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFileAttr"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change File Attributes"
        Me.GrbOwner.ResumeLayout(False)
        Me.GrbGroup.ResumeLayout(False)
        Me.GrbPublic.ResumeLayout(False)
        CType(Me.ChArray, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
