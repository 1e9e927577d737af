<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Arr_Dep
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAirport = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbArrivals = New System.Windows.Forms.ListBox()
        Me.lbDepartures = New System.Windows.Forms.ListBox()
        Me.lbAirports = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnDump = New System.Windows.Forms.Button()
        Me.gbArrivals = New System.Windows.Forms.GroupBox()
        Me.rbArr_Sat = New System.Windows.Forms.RadioButton()
        Me.rbArr_Fri = New System.Windows.Forms.RadioButton()
        Me.rbArr_Thu = New System.Windows.Forms.RadioButton()
        Me.rbArr_Wed = New System.Windows.Forms.RadioButton()
        Me.rbArr_Tue = New System.Windows.Forms.RadioButton()
        Me.rbArr_Mon = New System.Windows.Forms.RadioButton()
        Me.rbArr_Sun = New System.Windows.Forms.RadioButton()
        Me.gbDepartures = New System.Windows.Forms.GroupBox()
        Me.rbDep_Sat = New System.Windows.Forms.RadioButton()
        Me.rbDep_Fri = New System.Windows.Forms.RadioButton()
        Me.rbDep_Thu = New System.Windows.Forms.RadioButton()
        Me.rbDep_Wed = New System.Windows.Forms.RadioButton()
        Me.rbDep_Tue = New System.Windows.Forms.RadioButton()
        Me.rbDep_Mon = New System.Windows.Forms.RadioButton()
        Me.rbDep_Sun = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.gbArrivals.SuspendLayout()
        Me.gbDepartures.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(159, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Arrivals"
        '
        'lblAirport
        '
        Me.lblAirport.AutoSize = True
        Me.lblAirport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAirport.Location = New System.Drawing.Point(455, 22)
        Me.lblAirport.Name = "lblAirport"
        Me.lblAirport.Size = New System.Drawing.Size(71, 16)
        Me.lblAirport.TabIndex = 1
        Me.lblAirport.Text = "lblAirport"
        Me.lblAirport.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(714, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Departures"
        '
        'lbArrivals
        '
        Me.lbArrivals.FormattingEnabled = True
        Me.lbArrivals.Location = New System.Drawing.Point(12, 62)
        Me.lbArrivals.Name = "lbArrivals"
        Me.lbArrivals.Size = New System.Drawing.Size(390, 303)
        Me.lbArrivals.Sorted = True
        Me.lbArrivals.TabIndex = 3
        '
        'lbDepartures
        '
        Me.lbDepartures.FormattingEnabled = True
        Me.lbDepartures.Location = New System.Drawing.Point(585, 62)
        Me.lbDepartures.Name = "lbDepartures"
        Me.lbDepartures.Size = New System.Drawing.Size(385, 303)
        Me.lbDepartures.Sorted = True
        Me.lbDepartures.TabIndex = 4
        '
        'lbAirports
        '
        Me.lbAirports.FormattingEnabled = True
        Me.lbAirports.HorizontalScrollbar = True
        Me.lbAirports.Location = New System.Drawing.Point(415, 88)
        Me.lbAirports.Name = "lbAirports"
        Me.lbAirports.Size = New System.Drawing.Size(158, 238)
        Me.lbAirports.Sorted = True
        Me.lbAirports.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(429, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(127, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Select airport for which to"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(257, 46)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(121, 13)
        Me.Label29.TabIndex = 79
        Me.Label29.Text = "S   M   T   W   T    F    S"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 13)
        Me.Label5.TabIndex = 81
        Me.Label5.Text = "Time"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(58, 45)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(21, 13)
        Me.Label6.TabIndex = 82
        Me.Label6.Text = "FN"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(168, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.TabIndex = 83
        Me.Label7.Text = "From"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(589, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(30, 13)
        Me.Label8.TabIndex = 84
        Me.Label8.Text = "Time"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(633, 46)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(21, 13)
        Me.Label9.TabIndex = 85
        Me.Label9.Text = "FN"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(740, 46)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(20, 13)
        Me.Label10.TabIndex = 86
        Me.Label10.Text = "To"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(417, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(149, 13)
        Me.Label11.TabIndex = 87
        Me.Label11.Text = "display arrivals and departures"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(829, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(121, 13)
        Me.Label4.TabIndex = 88
        Me.Label4.Text = "S   M   T   W   T    F    S"
        '
        'btnDump
        '
        Me.btnDump.Location = New System.Drawing.Point(437, 333)
        Me.btnDump.Name = "btnDump"
        Me.btnDump.Size = New System.Drawing.Size(119, 32)
        Me.btnDump.TabIndex = 89
        Me.btnDump.Text = "&Dump to Notepad"
        Me.btnDump.UseVisualStyleBackColor = True
        '
        'gbArrivals
        '
        Me.gbArrivals.Controls.Add(Me.rbArr_Sat)
        Me.gbArrivals.Controls.Add(Me.rbArr_Fri)
        Me.gbArrivals.Controls.Add(Me.rbArr_Thu)
        Me.gbArrivals.Controls.Add(Me.rbArr_Wed)
        Me.gbArrivals.Controls.Add(Me.rbArr_Tue)
        Me.gbArrivals.Controls.Add(Me.rbArr_Mon)
        Me.gbArrivals.Controls.Add(Me.rbArr_Sun)
        Me.gbArrivals.Location = New System.Drawing.Point(250, 7)
        Me.gbArrivals.Name = "gbArrivals"
        Me.gbArrivals.Size = New System.Drawing.Size(135, 36)
        Me.gbArrivals.TabIndex = 90
        Me.gbArrivals.TabStop = False
        '
        'rbArr_Sat
        '
        Me.rbArr_Sat.AutoCheck = False
        Me.rbArr_Sat.AutoSize = True
        Me.rbArr_Sat.Location = New System.Drawing.Point(115, 15)
        Me.rbArr_Sat.Name = "rbArr_Sat"
        Me.rbArr_Sat.Size = New System.Drawing.Size(14, 13)
        Me.rbArr_Sat.TabIndex = 91
        Me.rbArr_Sat.TabStop = True
        Me.rbArr_Sat.UseVisualStyleBackColor = True
        '
        'rbArr_Fri
        '
        Me.rbArr_Fri.AutoCheck = False
        Me.rbArr_Fri.AutoSize = True
        Me.rbArr_Fri.Location = New System.Drawing.Point(97, 15)
        Me.rbArr_Fri.Name = "rbArr_Fri"
        Me.rbArr_Fri.Size = New System.Drawing.Size(14, 13)
        Me.rbArr_Fri.TabIndex = 92
        Me.rbArr_Fri.TabStop = True
        Me.rbArr_Fri.UseVisualStyleBackColor = True
        '
        'rbArr_Thu
        '
        Me.rbArr_Thu.AutoCheck = False
        Me.rbArr_Thu.AutoSize = True
        Me.rbArr_Thu.Location = New System.Drawing.Point(79, 15)
        Me.rbArr_Thu.Name = "rbArr_Thu"
        Me.rbArr_Thu.Size = New System.Drawing.Size(14, 13)
        Me.rbArr_Thu.TabIndex = 93
        Me.rbArr_Thu.TabStop = True
        Me.rbArr_Thu.UseVisualStyleBackColor = True
        '
        'rbArr_Wed
        '
        Me.rbArr_Wed.AutoCheck = False
        Me.rbArr_Wed.AutoSize = True
        Me.rbArr_Wed.Location = New System.Drawing.Point(61, 15)
        Me.rbArr_Wed.Name = "rbArr_Wed"
        Me.rbArr_Wed.Size = New System.Drawing.Size(14, 13)
        Me.rbArr_Wed.TabIndex = 94
        Me.rbArr_Wed.TabStop = True
        Me.rbArr_Wed.UseVisualStyleBackColor = True
        '
        'rbArr_Tue
        '
        Me.rbArr_Tue.AutoCheck = False
        Me.rbArr_Tue.AutoSize = True
        Me.rbArr_Tue.Location = New System.Drawing.Point(43, 15)
        Me.rbArr_Tue.Name = "rbArr_Tue"
        Me.rbArr_Tue.Size = New System.Drawing.Size(14, 13)
        Me.rbArr_Tue.TabIndex = 95
        Me.rbArr_Tue.TabStop = True
        Me.rbArr_Tue.UseVisualStyleBackColor = True
        '
        'rbArr_Mon
        '
        Me.rbArr_Mon.AutoCheck = False
        Me.rbArr_Mon.AutoSize = True
        Me.rbArr_Mon.Location = New System.Drawing.Point(25, 15)
        Me.rbArr_Mon.Name = "rbArr_Mon"
        Me.rbArr_Mon.Size = New System.Drawing.Size(14, 13)
        Me.rbArr_Mon.TabIndex = 96
        Me.rbArr_Mon.TabStop = True
        Me.rbArr_Mon.UseVisualStyleBackColor = True
        '
        'rbArr_Sun
        '
        Me.rbArr_Sun.AutoCheck = False
        Me.rbArr_Sun.AutoSize = True
        Me.rbArr_Sun.Location = New System.Drawing.Point(7, 15)
        Me.rbArr_Sun.Name = "rbArr_Sun"
        Me.rbArr_Sun.Size = New System.Drawing.Size(14, 13)
        Me.rbArr_Sun.TabIndex = 0
        Me.rbArr_Sun.TabStop = True
        Me.rbArr_Sun.UseVisualStyleBackColor = True
        '
        'gbDepartures
        '
        Me.gbDepartures.Controls.Add(Me.rbDep_Sat)
        Me.gbDepartures.Controls.Add(Me.rbDep_Fri)
        Me.gbDepartures.Controls.Add(Me.rbDep_Thu)
        Me.gbDepartures.Controls.Add(Me.rbDep_Wed)
        Me.gbDepartures.Controls.Add(Me.rbDep_Tue)
        Me.gbDepartures.Controls.Add(Me.rbDep_Mon)
        Me.gbDepartures.Controls.Add(Me.rbDep_Sun)
        Me.gbDepartures.Location = New System.Drawing.Point(822, 7)
        Me.gbDepartures.Name = "gbDepartures"
        Me.gbDepartures.Size = New System.Drawing.Size(135, 36)
        Me.gbDepartures.TabIndex = 91
        Me.gbDepartures.TabStop = False
        '
        'rbDep_Sat
        '
        Me.rbDep_Sat.AutoCheck = False
        Me.rbDep_Sat.AutoSize = True
        Me.rbDep_Sat.Location = New System.Drawing.Point(115, 15)
        Me.rbDep_Sat.Name = "rbDep_Sat"
        Me.rbDep_Sat.Size = New System.Drawing.Size(14, 13)
        Me.rbDep_Sat.TabIndex = 91
        Me.rbDep_Sat.TabStop = True
        Me.rbDep_Sat.UseVisualStyleBackColor = True
        '
        'rbDep_Fri
        '
        Me.rbDep_Fri.AutoCheck = False
        Me.rbDep_Fri.AutoSize = True
        Me.rbDep_Fri.Location = New System.Drawing.Point(97, 15)
        Me.rbDep_Fri.Name = "rbDep_Fri"
        Me.rbDep_Fri.Size = New System.Drawing.Size(14, 13)
        Me.rbDep_Fri.TabIndex = 92
        Me.rbDep_Fri.TabStop = True
        Me.rbDep_Fri.UseVisualStyleBackColor = True
        '
        'rbDep_Thu
        '
        Me.rbDep_Thu.AutoCheck = False
        Me.rbDep_Thu.AutoSize = True
        Me.rbDep_Thu.Location = New System.Drawing.Point(79, 15)
        Me.rbDep_Thu.Name = "rbDep_Thu"
        Me.rbDep_Thu.Size = New System.Drawing.Size(14, 13)
        Me.rbDep_Thu.TabIndex = 93
        Me.rbDep_Thu.TabStop = True
        Me.rbDep_Thu.UseVisualStyleBackColor = True
        '
        'rbDep_Wed
        '
        Me.rbDep_Wed.AutoCheck = False
        Me.rbDep_Wed.AutoSize = True
        Me.rbDep_Wed.Location = New System.Drawing.Point(61, 15)
        Me.rbDep_Wed.Name = "rbDep_Wed"
        Me.rbDep_Wed.Size = New System.Drawing.Size(14, 13)
        Me.rbDep_Wed.TabIndex = 94
        Me.rbDep_Wed.TabStop = True
        Me.rbDep_Wed.UseVisualStyleBackColor = True
        '
        'rbDep_Tue
        '
        Me.rbDep_Tue.AutoCheck = False
        Me.rbDep_Tue.AutoSize = True
        Me.rbDep_Tue.Location = New System.Drawing.Point(43, 15)
        Me.rbDep_Tue.Name = "rbDep_Tue"
        Me.rbDep_Tue.Size = New System.Drawing.Size(14, 13)
        Me.rbDep_Tue.TabIndex = 95
        Me.rbDep_Tue.TabStop = True
        Me.rbDep_Tue.UseVisualStyleBackColor = True
        '
        'rbDep_Mon
        '
        Me.rbDep_Mon.AutoCheck = False
        Me.rbDep_Mon.AutoSize = True
        Me.rbDep_Mon.Location = New System.Drawing.Point(25, 15)
        Me.rbDep_Mon.Name = "rbDep_Mon"
        Me.rbDep_Mon.Size = New System.Drawing.Size(14, 13)
        Me.rbDep_Mon.TabIndex = 96
        Me.rbDep_Mon.TabStop = True
        Me.rbDep_Mon.UseVisualStyleBackColor = True
        '
        'rbDep_Sun
        '
        Me.rbDep_Sun.AutoCheck = False
        Me.rbDep_Sun.AutoSize = True
        Me.rbDep_Sun.Location = New System.Drawing.Point(7, 15)
        Me.rbDep_Sun.Name = "rbDep_Sun"
        Me.rbDep_Sun.Size = New System.Drawing.Size(14, 13)
        Me.rbDep_Sun.TabIndex = 0
        Me.rbDep_Sun.TabStop = True
        Me.rbDep_Sun.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(95, 45)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(27, 13)
        Me.Label12.TabIndex = 92
        Me.Label12.Text = "Reg"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(670, 46)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(27, 13)
        Me.Label13.TabIndex = 93
        Me.Label13.Text = "Reg"
        '
        'Arr_Dep
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(983, 383)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.gbDepartures)
        Me.Controls.Add(Me.gbArrivals)
        Me.Controls.Add(Me.btnDump)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbAirports)
        Me.Controls.Add(Me.lbDepartures)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblAirport)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbArrivals)
        Me.Name = "Arr_Dep"
        Me.Text = "Arrivals and Departures"
        Me.gbArrivals.ResumeLayout(False)
        Me.gbArrivals.PerformLayout()
        Me.gbDepartures.ResumeLayout(False)
        Me.gbDepartures.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblAirport As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbArrivals As System.Windows.Forms.ListBox
    Friend WithEvents lbDepartures As System.Windows.Forms.ListBox
    Friend WithEvents lbAirports As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnDump As System.Windows.Forms.Button
    Friend WithEvents gbArrivals As System.Windows.Forms.GroupBox
    Friend WithEvents rbArr_Thu As System.Windows.Forms.RadioButton
    Friend WithEvents rbArr_Wed As System.Windows.Forms.RadioButton
    Friend WithEvents rbArr_Tue As System.Windows.Forms.RadioButton
    Friend WithEvents rbArr_Mon As System.Windows.Forms.RadioButton
    Friend WithEvents rbArr_Sun As System.Windows.Forms.RadioButton
    Friend WithEvents rbArr_Sat As System.Windows.Forms.RadioButton
    Friend WithEvents rbArr_Fri As System.Windows.Forms.RadioButton
    Friend WithEvents gbDepartures As System.Windows.Forms.GroupBox
    Friend WithEvents rbDep_Sat As System.Windows.Forms.RadioButton
    Friend WithEvents rbDep_Fri As System.Windows.Forms.RadioButton
    Friend WithEvents rbDep_Thu As System.Windows.Forms.RadioButton
    Friend WithEvents rbDep_Wed As System.Windows.Forms.RadioButton
    Friend WithEvents rbDep_Tue As System.Windows.Forms.RadioButton
    Friend WithEvents rbDep_Mon As System.Windows.Forms.RadioButton
    Friend WithEvents rbDep_Sun As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class
