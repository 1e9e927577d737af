<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityLevel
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
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnGo = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbAircraft = New System.Windows.Forms.RadioButton
        Me.rbUniform = New System.Windows.Forms.RadioButton
        Me.rbMaximizeAP = New System.Windows.Forms.RadioButton
        Me.rbProportional = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbAllTraffic = New System.Windows.Forms.TextBox
        Me.tbNoTraffic = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(39, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(354, 26)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Activity level(s) must as whole number(s) between 1 and 100." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  The ""All traffic"" value must be greater if both a" & _
            "re entered."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(182, 238)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(84, 30)
        Me.btnGo.TabIndex = 16
        Me.btnGo.Text = "Adjust"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbAircraft)
        Me.GroupBox1.Controls.Add(Me.rbUniform)
        Me.GroupBox1.Controls.Add(Me.rbMaximizeAP)
        Me.GroupBox1.Controls.Add(Me.rbProportional)
        Me.GroupBox1.Location = New System.Drawing.Point(103, 103)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(236, 115)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'rbAircraft
        '
        Me.rbAircraft.AutoSize = True
        Me.rbAircraft.Location = New System.Drawing.Point(18, 60)
        Me.rbAircraft.Name = "rbAircraft"
        Me.rbAircraft.Size = New System.Drawing.Size(187, 17)
        Me.rbAircraft.TabIndex = 8
        Me.rbAircraft.TabStop = True
        Me.rbAircraft.Text = "Proportional traffic for each aircraft"
        Me.rbAircraft.UseVisualStyleBackColor = True
        '
        'rbUniform
        '
        Me.rbUniform.AutoSize = True
        Me.rbUniform.Location = New System.Drawing.Point(18, 85)
        Me.rbUniform.Name = "rbUniform"
        Me.rbUniform.Size = New System.Drawing.Size(181, 17)
        Me.rbUniform.TabIndex = 7
        Me.rbUniform.TabStop = True
        Me.rbUniform.Text = "Uniform activity level (""All traffic"")"
        Me.rbUniform.UseVisualStyleBackColor = True
        '
        'rbMaximizeAP
        '
        Me.rbMaximizeAP.AutoSize = True
        Me.rbMaximizeAP.Location = New System.Drawing.Point(18, 37)
        Me.rbMaximizeAP.Name = "rbMaximizeAP"
        Me.rbMaximizeAP.Size = New System.Drawing.Size(192, 17)
        Me.rbMaximizeAP.TabIndex = 6
        Me.rbMaximizeAP.TabStop = True
        Me.rbMaximizeAP.Text = "Maximize distribution across airports"
        Me.rbMaximizeAP.UseVisualStyleBackColor = True
        '
        'rbProportional
        '
        Me.rbProportional.AutoSize = True
        Me.rbProportional.Location = New System.Drawing.Point(18, 14)
        Me.rbProportional.Name = "rbProportional"
        Me.rbProportional.Size = New System.Drawing.Size(172, 17)
        Me.rbProportional.TabIndex = 5
        Me.rbProportional.TabStop = True
        Me.rbProportional.Text = "Proportional traffic at all airports"
        Me.rbProportional.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(205, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Activity Level Range (%):  No traffic below"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(304, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "All traffic"
        '
        'tbAllTraffic
        '
        Me.tbAllTraffic.Location = New System.Drawing.Point(357, 62)
        Me.tbAllTraffic.Name = "tbAllTraffic"
        Me.tbAllTraffic.Size = New System.Drawing.Size(49, 20)
        Me.tbAllTraffic.TabIndex = 12
        Me.tbAllTraffic.Text = "100"
        '
        'tbNoTraffic
        '
        Me.tbNoTraffic.Location = New System.Drawing.Point(236, 62)
        Me.tbNoTraffic.Name = "tbNoTraffic"
        Me.tbNoTraffic.Size = New System.Drawing.Size(49, 20)
        Me.tbNoTraffic.TabIndex = 11
        Me.tbNoTraffic.Text = "1"
        '
        'ActivityLevel
        '
        Me.AcceptButton = Me.btnGo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 286)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbAllTraffic)
        Me.Controls.Add(Me.tbNoTraffic)
        Me.Name = "ActivityLevel"
        Me.Text = "ActivityLevel"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbAircraft As System.Windows.Forms.RadioButton
    Friend WithEvents rbUniform As System.Windows.Forms.RadioButton
    Friend WithEvents rbMaximizeAP As System.Windows.Forms.RadioButton
    Friend WithEvents rbProportional As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbAllTraffic As System.Windows.Forms.TextBox
    Friend WithEvents tbNoTraffic As System.Windows.Forms.TextBox
End Class
