<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AircraftEditor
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
		Me.lblRefNo = New System.Windows.Forms.Label
		Me.tbRefNo = New System.Windows.Forms.TextBox
		Me.lblAircraft = New System.Windows.Forms.Label
		Me.btnSaveToList = New System.Windows.Forms.Button
		Me.cbAircraft = New System.Windows.Forms.ComboBox
		Me.lblTailNo = New System.Windows.Forms.Label
		Me.lblAirline = New System.Windows.Forms.Label
		Me.lblParkingTypes = New System.Windows.Forms.Label
		Me.lblParkingCodes = New System.Windows.Forms.Label
		Me.lblATCType = New System.Windows.Forms.Label
		Me.lblATCModel = New System.Windows.Forms.Label
		Me.lblSize = New System.Windows.Forms.Label
		Me.lblCruiseSpeed = New System.Windows.Forms.Label
		Me.tbTailNo = New System.Windows.Forms.TextBox
		Me.tbAirline = New System.Windows.Forms.TextBox
		Me.tbParkingTypes = New System.Windows.Forms.TextBox
		Me.tbParkingCodes = New System.Windows.Forms.TextBox
		Me.tbParkRadius = New System.Windows.Forms.TextBox
		Me.tbATCType = New System.Windows.Forms.TextBox
		Me.tbATCModel = New System.Windows.Forms.TextBox
		Me.tbSize = New System.Windows.Forms.TextBox
		Me.chkHeavy = New System.Windows.Forms.CheckBox
		Me.tbFolder = New System.Windows.Forms.TextBox
		Me.btnSelect = New System.Windows.Forms.Button
		Me.lblAircraftFolder = New System.Windows.Forms.Label
		Me.tbCruiseSpeed = New System.Windows.Forms.TextBox
		Me.lblParkRadius = New System.Windows.Forms.Label
		Me.rbM = New System.Windows.Forms.RadioButton
		Me.rbFt = New System.Windows.Forms.RadioButton
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.lblFieldInform = New System.Windows.Forms.Label
		Me.lbParkingTypes = New System.Windows.Forms.ListBox
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.lblVersion = New System.Windows.Forms.Label
		Me.rbFSX = New System.Windows.Forms.RadioButton
		Me.rbFS9 = New System.Windows.Forms.RadioButton
		Me.btnSaveToFile = New System.Windows.Forms.Button
		Me.tbCruiseSpeed_List = New System.Windows.Forms.TextBox
		Me.lblCruiseSpeed_List = New System.Windows.Forms.Label
		Me.lblAircraftList = New System.Windows.Forms.Label
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.btnUseAC = New System.Windows.Forms.Button
		Me.btnImage = New System.Windows.Forms.Button
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblRefNo
		'
		Me.lblRefNo.AutoSize = True
		Me.lblRefNo.Location = New System.Drawing.Point(13, 24)
		Me.lblRefNo.Name = "lblRefNo"
		Me.lblRefNo.Size = New System.Drawing.Size(66, 13)
		Me.lblRefNo.TabIndex = 21
		Me.lblRefNo.Text = "A/C Ref No."
		'
		'tbRefNo
		'
		Me.tbRefNo.Location = New System.Drawing.Point(79, 20)
		Me.tbRefNo.Name = "tbRefNo"
		Me.tbRefNo.Size = New System.Drawing.Size(50, 20)
		Me.tbRefNo.TabIndex = 2
		'
		'lblAircraft
		'
		Me.lblAircraft.AutoSize = True
		Me.lblAircraft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAircraft.Location = New System.Drawing.Point(205, 80)
		Me.lblAircraft.Name = "lblAircraft"
		Me.lblAircraft.Size = New System.Drawing.Size(77, 13)
		Me.lblAircraft.TabIndex = 17
		Me.lblAircraft.Text = "Aircraft Title"
		'
		'btnSaveToList
		'
		Me.btnSaveToList.Location = New System.Drawing.Point(145, 586)
		Me.btnSaveToList.Name = "btnSaveToList"
		Me.btnSaveToList.Size = New System.Drawing.Size(201, 29)
		Me.btnSaveToList.TabIndex = 4
		Me.btnSaveToList.Text = "Add to/&Update Aircraft List"
		Me.btnSaveToList.UseVisualStyleBackColor = True
		'
		'cbAircraft
		'
		Me.cbAircraft.FormattingEnabled = True
		Me.cbAircraft.Location = New System.Drawing.Point(34, 100)
		Me.cbAircraft.MaxDropDownItems = 50
		Me.cbAircraft.Name = "cbAircraft"
		Me.cbAircraft.Size = New System.Drawing.Size(438, 21)
		Me.cbAircraft.TabIndex = 1
		'
		'lblTailNo
		'
		Me.lblTailNo.AutoSize = True
		Me.lblTailNo.Location = New System.Drawing.Point(25, 61)
		Me.lblTailNo.Name = "lblTailNo"
		Me.lblTailNo.Size = New System.Drawing.Size(106, 13)
		Me.lblTailNo.TabIndex = 24
		Me.lblTailNo.Text = "*Tail/Registation No."
		'
		'lblAirline
		'
		Me.lblAirline.AutoSize = True
		Me.lblAirline.Location = New System.Drawing.Point(25, 97)
		Me.lblAirline.Name = "lblAirline"
		Me.lblAirline.Size = New System.Drawing.Size(39, 13)
		Me.lblAirline.TabIndex = 25
		Me.lblAirline.Text = "*Airline"
		'
		'lblParkingTypes
		'
		Me.lblParkingTypes.AutoSize = True
		Me.lblParkingTypes.Location = New System.Drawing.Point(25, 133)
		Me.lblParkingTypes.Name = "lblParkingTypes"
		Me.lblParkingTypes.Size = New System.Drawing.Size(79, 13)
		Me.lblParkingTypes.TabIndex = 27
		Me.lblParkingTypes.Text = "*Parking Types"
		'
		'lblParkingCodes
		'
		Me.lblParkingCodes.AutoSize = True
		Me.lblParkingCodes.Location = New System.Drawing.Point(25, 171)
		Me.lblParkingCodes.Name = "lblParkingCodes"
		Me.lblParkingCodes.Size = New System.Drawing.Size(80, 13)
		Me.lblParkingCodes.TabIndex = 28
		Me.lblParkingCodes.Text = "*Parking Codes"
		'
		'lblATCType
		'
		Me.lblATCType.AutoSize = True
		Me.lblATCType.Location = New System.Drawing.Point(28, 207)
		Me.lblATCType.Name = "lblATCType"
		Me.lblATCType.Size = New System.Drawing.Size(55, 13)
		Me.lblATCType.TabIndex = 29
		Me.lblATCType.Text = "ATC Type"
		'
		'lblATCModel
		'
		Me.lblATCModel.AutoSize = True
		Me.lblATCModel.Location = New System.Drawing.Point(274, 207)
		Me.lblATCModel.Name = "lblATCModel"
		Me.lblATCModel.Size = New System.Drawing.Size(60, 13)
		Me.lblATCModel.TabIndex = 30
		Me.lblATCModel.Text = "ATC Model"
		'
		'lblSize
		'
		Me.lblSize.AutoSize = True
		Me.lblSize.Location = New System.Drawing.Point(6, 19)
		Me.lblSize.Name = "lblSize"
		Me.lblSize.Size = New System.Drawing.Size(37, 13)
		Me.lblSize.TabIndex = 31
		Me.lblSize.Text = "lblSize"
		'
		'lblCruiseSpeed
		'
		Me.lblCruiseSpeed.AutoSize = True
		Me.lblCruiseSpeed.Location = New System.Drawing.Point(290, 62)
		Me.lblCruiseSpeed.Name = "lblCruiseSpeed"
		Me.lblCruiseSpeed.Size = New System.Drawing.Size(93, 13)
		Me.lblCruiseSpeed.TabIndex = 32
		Me.lblCruiseSpeed.Text = "Cruise Speed (kts)"
		'
		'tbTailNo
		'
		Me.tbTailNo.Location = New System.Drawing.Point(132, 58)
		Me.tbTailNo.Name = "tbTailNo"
		Me.tbTailNo.Size = New System.Drawing.Size(70, 20)
		Me.tbTailNo.TabIndex = 33
		'
		'tbAirline
		'
		Me.tbAirline.Location = New System.Drawing.Point(73, 94)
		Me.tbAirline.Name = "tbAirline"
		Me.tbAirline.Size = New System.Drawing.Size(377, 20)
		Me.tbAirline.TabIndex = 34
		'
		'tbParkingTypes
		'
		Me.tbParkingTypes.Location = New System.Drawing.Point(110, 130)
		Me.tbParkingTypes.Name = "tbParkingTypes"
		Me.tbParkingTypes.Size = New System.Drawing.Size(340, 20)
		Me.tbParkingTypes.TabIndex = 35
		'
		'tbParkingCodes
		'
		Me.tbParkingCodes.Location = New System.Drawing.Point(110, 168)
		Me.tbParkingCodes.Name = "tbParkingCodes"
		Me.tbParkingCodes.Size = New System.Drawing.Size(340, 20)
		Me.tbParkingCodes.TabIndex = 36
		'
		'tbParkRadius
		'
		Me.tbParkRadius.Location = New System.Drawing.Point(275, 16)
		Me.tbParkRadius.Name = "tbParkRadius"
		Me.tbParkRadius.Size = New System.Drawing.Size(50, 20)
		Me.tbParkRadius.TabIndex = 37
		'
		'tbATCType
		'
		Me.tbATCType.Location = New System.Drawing.Point(90, 203)
		Me.tbATCType.Name = "tbATCType"
		Me.tbATCType.Size = New System.Drawing.Size(145, 20)
		Me.tbATCType.TabIndex = 38
		'
		'tbATCModel
		'
		Me.tbATCModel.Location = New System.Drawing.Point(337, 204)
		Me.tbATCModel.Name = "tbATCModel"
		Me.tbATCModel.Size = New System.Drawing.Size(113, 20)
		Me.tbATCModel.TabIndex = 39
		'
		'tbSize
		'
		Me.tbSize.Location = New System.Drawing.Point(99, 16)
		Me.tbSize.Name = "tbSize"
		Me.tbSize.Size = New System.Drawing.Size(52, 20)
		Me.tbSize.TabIndex = 40
		'
		'chkHeavy
		'
		Me.chkHeavy.AutoSize = True
		Me.chkHeavy.Location = New System.Drawing.Point(227, 61)
		Me.chkHeavy.Name = "chkHeavy"
		Me.chkHeavy.Size = New System.Drawing.Size(57, 17)
		Me.chkHeavy.TabIndex = 42
		Me.chkHeavy.Text = "Heavy"
		Me.chkHeavy.UseVisualStyleBackColor = True
		'
		'tbFolder
		'
		Me.tbFolder.Location = New System.Drawing.Point(38, 42)
		Me.tbFolder.Name = "tbFolder"
		Me.tbFolder.Size = New System.Drawing.Size(353, 20)
		Me.tbFolder.TabIndex = 0
		'
		'btnSelect
		'
		Me.btnSelect.Location = New System.Drawing.Point(401, 36)
		Me.btnSelect.Name = "btnSelect"
		Me.btnSelect.Size = New System.Drawing.Size(61, 30)
		Me.btnSelect.TabIndex = 1
		Me.btnSelect.Text = "Select"
		Me.btnSelect.UseVisualStyleBackColor = True
		'
		'lblAircraftFolder
		'
		Me.lblAircraftFolder.AutoSize = True
		Me.lblAircraftFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAircraftFolder.Location = New System.Drawing.Point(201, 26)
		Me.lblAircraftFolder.Name = "lblAircraftFolder"
		Me.lblAircraftFolder.Size = New System.Drawing.Size(87, 13)
		Me.lblAircraftFolder.TabIndex = 16
		Me.lblAircraftFolder.Text = "Aircraft Folder"
		'
		'tbCruiseSpeed
		'
		Me.tbCruiseSpeed.Location = New System.Drawing.Point(389, 58)
		Me.tbCruiseSpeed.Name = "tbCruiseSpeed"
		Me.tbCruiseSpeed.Size = New System.Drawing.Size(61, 20)
		Me.tbCruiseSpeed.TabIndex = 41
		'
		'lblParkRadius
		'
		Me.lblParkRadius.AutoSize = True
		Me.lblParkRadius.Location = New System.Drawing.Point(170, 19)
		Me.lblParkRadius.Name = "lblParkRadius"
		Me.lblParkRadius.Size = New System.Drawing.Size(102, 13)
		Me.lblParkRadius.TabIndex = 43
		Me.lblParkRadius.Text = "Min. Parking Radius"
		'
		'rbM
		'
		Me.rbM.AutoSize = True
		Me.rbM.Location = New System.Drawing.Point(338, 10)
		Me.rbM.Name = "rbM"
		Me.rbM.Size = New System.Drawing.Size(34, 17)
		Me.rbM.TabIndex = 44
		Me.rbM.TabStop = True
		Me.rbM.Text = "M"
		Me.rbM.UseVisualStyleBackColor = True
		'
		'rbFt
		'
		Me.rbFt.AutoSize = True
		Me.rbFt.Location = New System.Drawing.Point(338, 27)
		Me.rbFt.Name = "rbFt"
		Me.rbFt.Size = New System.Drawing.Size(34, 17)
		Me.rbFt.TabIndex = 45
		Me.rbFt.TabStop = True
		Me.rbFt.Text = "Ft"
		Me.rbFt.UseVisualStyleBackColor = True
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.rbFt)
		Me.GroupBox1.Controls.Add(Me.rbM)
		Me.GroupBox1.Controls.Add(Me.lblParkRadius)
		Me.GroupBox1.Controls.Add(Me.tbParkRadius)
		Me.GroupBox1.Controls.Add(Me.tbSize)
		Me.GroupBox1.Controls.Add(Me.lblSize)
		Me.GroupBox1.Location = New System.Drawing.Point(47, 230)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(378, 50)
		Me.GroupBox1.TabIndex = 46
		Me.GroupBox1.TabStop = False
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.lblFieldInform)
		Me.GroupBox2.Controls.Add(Me.lbParkingTypes)
		Me.GroupBox2.Controls.Add(Me.GroupBox3)
		Me.GroupBox2.Controls.Add(Me.btnSaveToFile)
		Me.GroupBox2.Controls.Add(Me.GroupBox1)
		Me.GroupBox2.Controls.Add(Me.chkHeavy)
		Me.GroupBox2.Controls.Add(Me.tbCruiseSpeed)
		Me.GroupBox2.Controls.Add(Me.tbATCModel)
		Me.GroupBox2.Controls.Add(Me.tbATCType)
		Me.GroupBox2.Controls.Add(Me.tbParkingCodes)
		Me.GroupBox2.Controls.Add(Me.tbParkingTypes)
		Me.GroupBox2.Controls.Add(Me.tbAirline)
		Me.GroupBox2.Controls.Add(Me.tbTailNo)
		Me.GroupBox2.Controls.Add(Me.lblCruiseSpeed)
		Me.GroupBox2.Controls.Add(Me.lblATCModel)
		Me.GroupBox2.Controls.Add(Me.lblATCType)
		Me.GroupBox2.Controls.Add(Me.lblParkingCodes)
		Me.GroupBox2.Controls.Add(Me.lblParkingTypes)
		Me.GroupBox2.Controls.Add(Me.lblAirline)
		Me.GroupBox2.Controls.Add(Me.lblTailNo)
		Me.GroupBox2.Location = New System.Drawing.Point(12, 204)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(473, 364)
		Me.GroupBox2.TabIndex = 47
		Me.GroupBox2.TabStop = False
		'
		'lblFieldInform
		'
		Me.lblFieldInform.AutoSize = True
		Me.lblFieldInform.Location = New System.Drawing.Point(51, 295)
		Me.lblFieldInform.Name = "lblFieldInform"
		Me.lblFieldInform.Size = New System.Drawing.Size(368, 13)
		Me.lblFieldInform.TabIndex = 50
		Me.lblFieldInform.Text = "Fields designated with an asterisk (*) apply only to the selected AI aircraft tit" & _
		"le"
		'
		'lbParkingTypes
		'
		Me.lbParkingTypes.FormattingEnabled = True
		Me.lbParkingTypes.Items.AddRange(New Object() {"RAMP", "GATE", "DOCK", "CARGO", "MIL_CARGO", "MIL_COMBAT"})
		Me.lbParkingTypes.Location = New System.Drawing.Point(374, 149)
		Me.lbParkingTypes.Name = "lbParkingTypes"
		Me.lbParkingTypes.Size = New System.Drawing.Size(76, 82)
		Me.lbParkingTypes.TabIndex = 49
		Me.lbParkingTypes.Visible = False
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.lblVersion)
		Me.GroupBox3.Controls.Add(Me.rbFSX)
		Me.GroupBox3.Controls.Add(Me.rbFS9)
		Me.GroupBox3.Location = New System.Drawing.Point(119, 11)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(233, 35)
		Me.GroupBox3.TabIndex = 48
		Me.GroupBox3.TabStop = False
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.Location = New System.Drawing.Point(24, 14)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Size = New System.Drawing.Size(102, 13)
		Me.lblVersion.TabIndex = 2
		Me.lblVersion.Text = "Aircraft Data for:"
		'
		'rbFSX
		'
		Me.rbFSX.AutoSize = True
		Me.rbFSX.Location = New System.Drawing.Point(182, 12)
		Me.rbFSX.Name = "rbFSX"
		Me.rbFSX.Size = New System.Drawing.Size(45, 17)
		Me.rbFSX.TabIndex = 1
		Me.rbFSX.TabStop = True
		Me.rbFSX.Text = "FSX"
		Me.rbFSX.UseVisualStyleBackColor = True
		'
		'rbFS9
		'
		Me.rbFS9.AutoSize = True
		Me.rbFS9.Location = New System.Drawing.Point(132, 12)
		Me.rbFS9.Name = "rbFS9"
		Me.rbFS9.Size = New System.Drawing.Size(44, 17)
		Me.rbFS9.TabIndex = 0
		Me.rbFS9.TabStop = True
		Me.rbFS9.Text = "FS9"
		Me.rbFS9.UseVisualStyleBackColor = True
		'
		'btnSaveToFile
		'
		Me.btnSaveToFile.Location = New System.Drawing.Point(133, 322)
		Me.btnSaveToFile.Name = "btnSaveToFile"
		Me.btnSaveToFile.Size = New System.Drawing.Size(201, 28)
		Me.btnSaveToFile.TabIndex = 47
		Me.btnSaveToFile.Text = "Update ""aircraft.cfg""/""sim.cfg""  &File"
		Me.btnSaveToFile.UseVisualStyleBackColor = True
		'
		'tbCruiseSpeed_List
		'
		Me.tbCruiseSpeed_List.Location = New System.Drawing.Point(234, 20)
		Me.tbCruiseSpeed_List.Name = "tbCruiseSpeed_List"
		Me.tbCruiseSpeed_List.Size = New System.Drawing.Size(61, 20)
		Me.tbCruiseSpeed_List.TabIndex = 49
		'
		'lblCruiseSpeed_List
		'
		Me.lblCruiseSpeed_List.AutoSize = True
		Me.lblCruiseSpeed_List.Location = New System.Drawing.Point(137, 24)
		Me.lblCruiseSpeed_List.Name = "lblCruiseSpeed_List"
		Me.lblCruiseSpeed_List.Size = New System.Drawing.Size(93, 13)
		Me.lblCruiseSpeed_List.TabIndex = 48
		Me.lblCruiseSpeed_List.Text = "Cruise Speed (kts)"
		'
		'lblAircraftList
		'
		Me.lblAircraftList.AutoSize = True
		Me.lblAircraftList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAircraftList.Location = New System.Drawing.Point(87, 0)
		Me.lblAircraftList.Name = "lblAircraftList"
		Me.lblAircraftList.Size = New System.Drawing.Size(143, 13)
		Me.lblAircraftList.TabIndex = 51
		Me.lblAircraftList.Text = "     Aircraft List Data     "
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.lblAircraftList)
		Me.GroupBox4.Controls.Add(Me.tbCruiseSpeed_List)
		Me.GroupBox4.Controls.Add(Me.lblCruiseSpeed_List)
		Me.GroupBox4.Controls.Add(Me.lblRefNo)
		Me.GroupBox4.Controls.Add(Me.tbRefNo)
		Me.GroupBox4.Location = New System.Drawing.Point(12, 141)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(310, 57)
		Me.GroupBox4.TabIndex = 52
		Me.GroupBox4.TabStop = False
		'
		'btnUseAC
		'
		Me.btnUseAC.Location = New System.Drawing.Point(401, 146)
		Me.btnUseAC.Name = "btnUseAC"
		Me.btnUseAC.Size = New System.Drawing.Size(84, 51)
		Me.btnUseAC.TabIndex = 53
		Me.btnUseAC.Text = "Use &Cruise Speed from Aircraft Data"
		Me.btnUseAC.UseVisualStyleBackColor = True
		'
		'btnImage
		'
		Me.btnImage.Location = New System.Drawing.Point(331, 146)
		Me.btnImage.Name = "btnImage"
		Me.btnImage.Size = New System.Drawing.Size(64, 51)
		Me.btnImage.TabIndex = 54
		Me.btnImage.Text = "Image"
		Me.btnImage.UseVisualStyleBackColor = True
		'
		'AircraftEditor
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(505, 632)
		Me.Controls.Add(Me.btnImage)
		Me.Controls.Add(Me.btnUseAC)
		Me.Controls.Add(Me.GroupBox4)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.lblAircraftFolder)
		Me.Controls.Add(Me.btnSelect)
		Me.Controls.Add(Me.tbFolder)
		Me.Controls.Add(Me.lblAircraft)
		Me.Controls.Add(Me.btnSaveToList)
		Me.Controls.Add(Me.cbAircraft)
		Me.Name = "AircraftEditor"
		Me.Text = "Aircraft Editor"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.GroupBox4.ResumeLayout(False)
		Me.GroupBox4.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents lblRefNo As System.Windows.Forms.Label
	Friend WithEvents tbRefNo As System.Windows.Forms.TextBox
	Friend WithEvents lblAircraft As System.Windows.Forms.Label
	Friend WithEvents btnSaveToList As System.Windows.Forms.Button
	Friend WithEvents cbAircraft As System.Windows.Forms.ComboBox
	Friend WithEvents lblTailNo As System.Windows.Forms.Label
	Friend WithEvents lblAirline As System.Windows.Forms.Label
	Friend WithEvents lblParkingTypes As System.Windows.Forms.Label
	Friend WithEvents lblParkingCodes As System.Windows.Forms.Label
	Friend WithEvents lblATCType As System.Windows.Forms.Label
	Friend WithEvents lblATCModel As System.Windows.Forms.Label
	Friend WithEvents lblSize As System.Windows.Forms.Label
	Friend WithEvents lblCruiseSpeed As System.Windows.Forms.Label
	Friend WithEvents tbTailNo As System.Windows.Forms.TextBox
	Friend WithEvents tbAirline As System.Windows.Forms.TextBox
	Friend WithEvents tbParkingTypes As System.Windows.Forms.TextBox
	Friend WithEvents tbParkingCodes As System.Windows.Forms.TextBox
	Friend WithEvents tbParkRadius As System.Windows.Forms.TextBox
	Friend WithEvents tbATCType As System.Windows.Forms.TextBox
	Friend WithEvents tbATCModel As System.Windows.Forms.TextBox
	Friend WithEvents tbSize As System.Windows.Forms.TextBox
	Friend WithEvents chkHeavy As System.Windows.Forms.CheckBox
	Friend WithEvents tbFolder As System.Windows.Forms.TextBox
	Friend WithEvents btnSelect As System.Windows.Forms.Button
	Friend WithEvents lblAircraftFolder As System.Windows.Forms.Label
	Friend WithEvents tbCruiseSpeed As System.Windows.Forms.TextBox
	Friend WithEvents lblParkRadius As System.Windows.Forms.Label
	Friend WithEvents rbM As System.Windows.Forms.RadioButton
	Friend WithEvents rbFt As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents btnSaveToFile As System.Windows.Forms.Button
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents lblVersion As System.Windows.Forms.Label
	Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
	Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
	Friend WithEvents lbParkingTypes As System.Windows.Forms.ListBox
	Friend WithEvents tbCruiseSpeed_List As System.Windows.Forms.TextBox
	Friend WithEvents lblCruiseSpeed_List As System.Windows.Forms.Label
	Friend WithEvents lblAircraftList As System.Windows.Forms.Label
	Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
	Friend WithEvents btnUseAC As System.Windows.Forms.Button
	Friend WithEvents lblFieldInform As System.Windows.Forms.Label
	Friend WithEvents btnImage As System.Windows.Forms.Button
End Class
