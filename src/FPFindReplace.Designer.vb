<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPFindReplace
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnFindAll = New System.Windows.Forms.Button()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.lblReplace = New System.Windows.Forms.Label()
        Me.tbReplace = New System.Windows.Forms.TextBox()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.lblFindFP_Field = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.rbLE = New System.Windows.Forms.RadioButton()
        Me.rbGE = New System.Windows.Forms.RadioButton()
        Me.rbGT = New System.Windows.Forms.RadioButton()
        Me.rbEQ = New System.Windows.Forms.RadioButton()
        Me.rbLT = New System.Windows.Forms.RadioButton()
        Me.cbField = New System.Windows.Forms.ComboBox()
        Me.btnFindNext = New System.Windows.Forms.Button()
        Me.btnFind = New System.Windows.Forms.Button()
        Me.tbFind = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnFindAll
        '
        Me.btnFindAll.Location = New System.Drawing.Point(188, 160)
        Me.btnFindAll.Name = "btnFindAll"
        Me.btnFindAll.Size = New System.Drawing.Size(71, 30)
        Me.btnFindAll.TabIndex = 228
        Me.btnFindAll.Text = "&All"
        Me.btnFindAll.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Location = New System.Drawing.Point(60, 258)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(151, 30)
        Me.btnReplace.TabIndex = 227
        Me.btnReplace.Text = "&Replace In Selected FPs"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.Location = New System.Drawing.Point(28, 222)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(69, 13)
        Me.lblReplace.TabIndex = 225
        Me.lblReplace.Text = "Replace with"
        '
        'tbReplace
        '
        Me.tbReplace.Location = New System.Drawing.Point(103, 219)
        Me.tbReplace.Name = "tbReplace"
        Me.tbReplace.Size = New System.Drawing.Size(150, 20)
        Me.tbReplace.TabIndex = 224
        '
        'lblFind
        '
        Me.lblFind.AutoSize = True
        Me.lblFind.Location = New System.Drawing.Point(27, 126)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(27, 13)
        Me.lblFind.TabIndex = 223
        Me.lblFind.Text = "Find"
        '
        'lblFindFP_Field
        '
        Me.lblFindFP_Field.AutoSize = True
        Me.lblFindFP_Field.Location = New System.Drawing.Point(67, 24)
        Me.lblFindFP_Field.Name = "lblFindFP_Field"
        Me.lblFindFP_Field.Size = New System.Drawing.Size(29, 13)
        Me.lblFindFP_Field.TabIndex = 222
        Me.lblFindFP_Field.Text = "Field"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rbLE)
        Me.GroupBox7.Controls.Add(Me.rbGE)
        Me.GroupBox7.Controls.Add(Me.rbGT)
        Me.GroupBox7.Controls.Add(Me.rbEQ)
        Me.GroupBox7.Controls.Add(Me.rbLT)
        Me.GroupBox7.Location = New System.Drawing.Point(24, 48)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(235, 35)
        Me.GroupBox7.TabIndex = 221
        Me.GroupBox7.TabStop = False
        '
        'rbLE
        '
        Me.rbLE.AutoSize = True
        Me.rbLE.Location = New System.Drawing.Point(54, 12)
        Me.rbLE.Name = "rbLE"
        Me.rbLE.Size = New System.Drawing.Size(37, 17)
        Me.rbLE.TabIndex = 102
        Me.rbLE.TabStop = True
        Me.rbLE.Text = "<="
        Me.rbLE.UseVisualStyleBackColor = True
        '
        'rbGE
        '
        Me.rbGE.AutoSize = True
        Me.rbGE.Location = New System.Drawing.Point(150, 12)
        Me.rbGE.Name = "rbGE"
        Me.rbGE.Size = New System.Drawing.Size(37, 17)
        Me.rbGE.TabIndex = 101
        Me.rbGE.TabStop = True
        Me.rbGE.Text = "=>"
        Me.rbGE.UseVisualStyleBackColor = True
        '
        'rbGT
        '
        Me.rbGT.AutoSize = True
        Me.rbGT.Location = New System.Drawing.Point(198, 12)
        Me.rbGT.Name = "rbGT"
        Me.rbGT.Size = New System.Drawing.Size(31, 17)
        Me.rbGT.TabIndex = 100
        Me.rbGT.TabStop = True
        Me.rbGT.Text = ">"
        Me.rbGT.UseVisualStyleBackColor = True
        '
        'rbEQ
        '
        Me.rbEQ.AutoSize = True
        Me.rbEQ.Location = New System.Drawing.Point(105, 12)
        Me.rbEQ.Name = "rbEQ"
        Me.rbEQ.Size = New System.Drawing.Size(31, 17)
        Me.rbEQ.TabIndex = 99
        Me.rbEQ.TabStop = True
        Me.rbEQ.Text = "="
        Me.rbEQ.UseVisualStyleBackColor = True
        '
        'rbLT
        '
        Me.rbLT.AutoSize = True
        Me.rbLT.Location = New System.Drawing.Point(10, 12)
        Me.rbLT.Name = "rbLT"
        Me.rbLT.Size = New System.Drawing.Size(31, 17)
        Me.rbLT.TabIndex = 98
        Me.rbLT.TabStop = True
        Me.rbLT.Text = "<"
        Me.rbLT.UseVisualStyleBackColor = True
        '
        'cbField
        '
        Me.cbField.FormattingEnabled = True
        Me.cbField.Location = New System.Drawing.Point(103, 21)
        Me.cbField.MaxDropDownItems = 11
        Me.cbField.Name = "cbField"
        Me.cbField.Size = New System.Drawing.Size(100, 21)
        Me.cbField.TabIndex = 220
        '
        'btnFindNext
        '
        Me.btnFindNext.Location = New System.Drawing.Point(105, 160)
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.Size = New System.Drawing.Size(71, 30)
        Me.btnFindNext.TabIndex = 219
        Me.btnFindNext.Text = "&Next"
        Me.btnFindNext.UseVisualStyleBackColor = True
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(24, 160)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(72, 30)
        Me.btnFind.TabIndex = 218
        Me.btnFind.Text = "&First"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'tbFind
        '
        Me.tbFind.Location = New System.Drawing.Point(60, 123)
        Me.tbFind.Name = "tbFind"
        Me.tbFind.Size = New System.Drawing.Size(193, 20)
        Me.tbFind.TabIndex = 217
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(222, 13)
        Me.Label1.TabIndex = 229
        Me.Label1.Text = "(UTC times and ICAO airport designators only)"
        '
        'FPFindReplace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(283, 300)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnFindAll)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.lblReplace)
        Me.Controls.Add(Me.tbReplace)
        Me.Controls.Add(Me.lblFind)
        Me.Controls.Add(Me.lblFindFP_Field)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.cbField)
        Me.Controls.Add(Me.btnFindNext)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.tbFind)
        Me.Name = "FPFindReplace"
        Me.Text = "FP List Find/Replace"
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnFindAll As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents tbReplace As System.Windows.Forms.TextBox
    Friend WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents lblFindFP_Field As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents rbGT As System.Windows.Forms.RadioButton
    Friend WithEvents rbEQ As System.Windows.Forms.RadioButton
    Friend WithEvents rbLT As System.Windows.Forms.RadioButton
    Friend WithEvents cbField As System.Windows.Forms.ComboBox
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents tbFind As System.Windows.Forms.TextBox
    Friend WithEvents rbLE As System.Windows.Forms.RadioButton
    Friend WithEvents rbGE As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
