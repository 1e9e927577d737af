Partial Class FPEditor
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lbCity = New System.Windows.Forms.ListBox
        Me.chkUseIATA = New System.Windows.Forms.CheckBox
        Me.cbTimeZone = New System.Windows.Forms.ComboBox
        Me.lblCons2 = New System.Windows.Forms.Label
        Me.lblCons1 = New System.Windows.Forms.Label
        Me.chkConsolidate = New System.Windows.Forms.CheckBox
        Me.lblTNG = New System.Windows.Forms.Label
        Me.chkTNG = New System.Windows.Forms.CheckBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.gbLocalTime = New System.Windows.Forms.GroupBox
        Me.rbSumTime = New System.Windows.Forms.RadioButton
        Me.rbStdTime = New System.Windows.Forms.RadioButton
        Me.chkLocalTime = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rbRefNo = New System.Windows.Forms.RadioButton
        Me.rbTitle = New System.Windows.Forms.RadioButton
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblCallSign = New System.Windows.Forms.Label
        Me.lblLGListChanged = New System.Windows.Forms.Label
        Me.lblFPListChanged = New System.Windows.Forms.Label
        Me.lblACListChanged = New System.Windows.Forms.Label
        Me.lblDuration = New System.Windows.Forms.Label
        Me.tbDuration = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbVFR = New System.Windows.Forms.RadioButton
        Me.rbIFR = New System.Windows.Forms.RadioButton
        Me.btnLegInsert = New System.Windows.Forms.Button
        Me.lblDist = New System.Windows.Forms.Label
        Me.lblETA = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbWeek = New System.Windows.Forms.RadioButton
        Me.rb24Hr = New System.Windows.Forms.RadioButton
        Me.rb12Hr = New System.Windows.Forms.RadioButton
        Me.rb8Hr = New System.Windows.Forms.RadioButton
        Me.rb6Hr = New System.Windows.Forms.RadioButton
        Me.rb4Hr = New System.Windows.Forms.RadioButton
        Me.rb2Hr = New System.Windows.Forms.RadioButton
        Me.rb1Hr = New System.Windows.Forms.RadioButton
        Me.tbETA = New System.Windows.Forms.TextBox
        Me.tbDist = New System.Windows.Forms.TextBox
        Me.btnFPAdd = New System.Windows.Forms.Button
        Me.btnFPInsert = New System.Windows.Forms.Button
        Me.btnLegAdd = New System.Windows.Forms.Button
        Me.btnLegDelete = New System.Windows.Forms.Button
        Me.btnLegSave = New System.Windows.Forms.Button
        Me.btnFPNew = New System.Windows.Forms.Button
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.btnFPSave = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rbF = New System.Windows.Forms.RadioButton
        Me.rbR = New System.Windows.Forms.RadioButton
        Me.lblDOW = New System.Windows.Forms.Label
        Me.lbAP = New System.Windows.Forms.ListBox
        Me.lbLegs = New System.Windows.Forms.ListBox
        Me.chkWed = New System.Windows.Forms.CheckBox
        Me.chkSat = New System.Windows.Forms.CheckBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.chkFri = New System.Windows.Forms.CheckBox
        Me.chkThu = New System.Windows.Forms.CheckBox
        Me.chkTue = New System.Windows.Forms.CheckBox
        Me.chkMon = New System.Windows.Forms.CheckBox
        Me.chkSun = New System.Windows.Forms.CheckBox
        Me.lblFN = New System.Windows.Forms.Label
        Me.tbFN = New System.Windows.Forms.TextBox
        Me.tbAlt = New System.Windows.Forms.TextBox
        Me.lblLevel = New System.Windows.Forms.Label
        Me.tbLevel = New System.Windows.Forms.TextBox
        Me.lblDepTime = New System.Windows.Forms.Label
        Me.lblOrig = New System.Windows.Forms.Label
        Me.lblAlt = New System.Windows.Forms.Label
        Me.lblArrTime = New System.Windows.Forms.Label
        Me.lblDest = New System.Windows.Forms.Label
        Me.tbDepTime = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbUserETA = New System.Windows.Forms.TextBox
        Me.tbDest = New System.Windows.Forms.TextBox
        Me.tbOrig = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblTailNumber = New System.Windows.Forms.Label
        Me.tbTailNumber = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbAC = New System.Windows.Forms.ComboBox
        Me.lbFP = New System.Windows.Forms.ListBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Open_Text = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Open_Traffic = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Merge = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Reload = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Save = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_SaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Compile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_CompileAgain = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Traffic_Validate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Traffic_FindFS9 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Traffic_Convert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Traffic_Restore = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Traffic_MissingACs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Traffic_UnusedACs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_CheckVisit = New System.Windows.Forms.ToolStripMenuItem
        Me.tbCheckVisit = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Traffic_IsACUsed = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Traffic_WhereACUsed = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Exit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_New = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFP_TextEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_FindReplace = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_DeleteSelected = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_Clear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFP_Validate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_Convert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_Subset = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFP_TimeTable = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFP_AdjustETA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_AdjustETD = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_Advance = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_Retard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_AdjustDays = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFP_Normalize = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFP_Sit_Minimum = New System.Windows.Forms.ToolStripMenuItem
        Me.tbSit_Minimum = New System.Windows.Forms.ToolStripTextBox
        Me.mnuFP_ETDPreset = New System.Windows.Forms.ToolStripMenuItem
        Me.tbETDPreset = New System.Windows.Forms.ToolStripTextBox
        Me.mnuAircraft = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_Clear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAC_Load = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_Merge = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAC_AddSingle = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_BulkAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_Modify = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_Substitute = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_Renumber = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_RestoreCruise = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAC_DeleteSelected = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_DeleteUnused = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAC_Save = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_SaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAC_OpenEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_TextEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_CheckMissing = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_CheckDuplicates = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAC_FindACInTraffic = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAP_Find = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAP_LocalTime = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAP_Edit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAP_ConfirmTemp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAP_BulkUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAP_GetAirports = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAP_Show = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAP_Show_Name = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAP_Show_City = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAP_Show_UTCOffset = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_ShowMainPanel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_OpenMainPanel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptions_Tooltips = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptions_Reload = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_Updates = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptions_AlwaysRenumberACs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_UseACCfgCruiseSpeed = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_ShowMissingACs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptions_IDNonStockAPs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptions_Backup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_CompileRaw = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_SuppressWarnings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions_AllDrives = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_Manual = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_About = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelp_CheckUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAC = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuAC_Modify = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAC_AircraftEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuAC_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAC_DeleteSelected = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAC_DeleteUnused = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuAC_TextEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAP = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuAP_AirportEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAP_TimeOffset = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAP_AirportTree = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuFP = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuFP_TextEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuFP_Timetable = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuFP_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.lblTarget = New System.Windows.Forms.Label
        Me.gbTarget = New System.Windows.Forms.GroupBox
        Me.rbFSX = New System.Windows.Forms.RadioButton
        Me.rbFS9 = New System.Windows.Forms.RadioButton
        Me.btnUpdateSelectedLegs = New System.Windows.Forms.Button
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbLocalTime.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.cmnuAC.SuspendLayout()
        Me.cmnuAP.SuspendLayout()
        Me.cmnuFP.SuspendLayout()
        Me.gbTarget.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbCity
        '
        Me.lbCity.FormattingEnabled = True
        Me.lbCity.Location = New System.Drawing.Point(470, 336)
        Me.lbCity.Name = "lbCity"
        Me.lbCity.Size = New System.Drawing.Size(120, 95)
        Me.lbCity.TabIndex = 288
        Me.lbCity.Visible = False
        '
        'chkUseIATA
        '
        Me.chkUseIATA.AutoSize = True
        Me.chkUseIATA.Location = New System.Drawing.Point(248, 515)
        Me.chkUseIATA.Name = "chkUseIATA"
        Me.chkUseIATA.Size = New System.Drawing.Size(138, 17)
        Me.chkUseIATA.TabIndex = 294
        Me.chkUseIATA.Text = "Use IATA Airport Codes"
        Me.chkUseIATA.UseVisualStyleBackColor = True
        '
        'cbTimeZone
        '
        Me.cbTimeZone.FormattingEnabled = True
        Me.cbTimeZone.Location = New System.Drawing.Point(417, 58)
        Me.cbTimeZone.Name = "cbTimeZone"
        Me.cbTimeZone.Size = New System.Drawing.Size(220, 21)
        Me.cbTimeZone.TabIndex = 291
        '
        'lblCons2
        '
        Me.lblCons2.AutoSize = True
        Me.lblCons2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblCons2.Location = New System.Drawing.Point(917, 515)
        Me.lblCons2.Name = "lblCons2"
        Me.lblCons2.Size = New System.Drawing.Size(64, 13)
        Me.lblCons2.TabIndex = 287
        Me.lblCons2.Text = "Weekly FPs"
        '
        'lblCons1
        '
        Me.lblCons1.AutoSize = True
        Me.lblCons1.Location = New System.Drawing.Point(917, 500)
        Me.lblCons1.Name = "lblCons1"
        Me.lblCons1.Size = New System.Drawing.Size(62, 13)
        Me.lblCons1.TabIndex = 286
        Me.lblCons1.Text = "Consolidate"
        '
        'chkConsolidate
        '
        Me.chkConsolidate.AutoSize = True
        Me.chkConsolidate.Location = New System.Drawing.Point(896, 508)
        Me.chkConsolidate.Name = "chkConsolidate"
        Me.chkConsolidate.Size = New System.Drawing.Size(15, 14)
        Me.chkConsolidate.TabIndex = 285
        Me.chkConsolidate.UseVisualStyleBackColor = True
        '
        'lblTNG
        '
        Me.lblTNG.AutoSize = True
        Me.lblTNG.Location = New System.Drawing.Point(539, 186)
        Me.lblTNG.Name = "lblTNG"
        Me.lblTNG.Size = New System.Drawing.Size(30, 13)
        Me.lblTNG.TabIndex = 290
        Me.lblTNG.Text = "TNG"
        '
        'chkTNG
        '
        Me.chkTNG.AutoSize = True
        Me.chkTNG.Location = New System.Drawing.Point(549, 203)
        Me.chkTNG.Name = "chkTNG"
        Me.chkTNG.Size = New System.Drawing.Size(15, 14)
        Me.chkTNG.TabIndex = 289
        Me.chkTNG.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(494, 36)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 13)
        Me.Label17.TabIndex = 255
        Me.Label17.Text = "TIME ZONE"
        '
        'gbLocalTime
        '
        Me.gbLocalTime.Controls.Add(Me.rbSumTime)
        Me.gbLocalTime.Controls.Add(Me.rbStdTime)
        Me.gbLocalTime.Controls.Add(Me.chkLocalTime)
        Me.gbLocalTime.Location = New System.Drawing.Point(401, 79)
        Me.gbLocalTime.Name = "gbLocalTime"
        Me.gbLocalTime.Size = New System.Drawing.Size(243, 30)
        Me.gbLocalTime.TabIndex = 283
        Me.gbLocalTime.TabStop = False
        '
        'rbSumTime
        '
        Me.rbSumTime.AutoSize = True
        Me.rbSumTime.Location = New System.Drawing.Point(177, 9)
        Me.rbSumTime.Name = "rbSumTime"
        Me.rbSumTime.Size = New System.Drawing.Size(63, 17)
        Me.rbSumTime.TabIndex = 87
        Me.rbSumTime.TabStop = True
        Me.rbSumTime.Text = "Summer"
        Me.rbSumTime.UseVisualStyleBackColor = True
        '
        'rbStdTime
        '
        Me.rbStdTime.AutoSize = True
        Me.rbStdTime.Location = New System.Drawing.Point(104, 9)
        Me.rbStdTime.Name = "rbStdTime"
        Me.rbStdTime.Size = New System.Drawing.Size(68, 17)
        Me.rbStdTime.TabIndex = 86
        Me.rbStdTime.TabStop = True
        Me.rbStdTime.Text = "Standard"
        Me.rbStdTime.UseVisualStyleBackColor = True
        '
        'chkLocalTime
        '
        Me.chkLocalTime.AutoSize = True
        Me.chkLocalTime.Location = New System.Drawing.Point(12, 10)
        Me.chkLocalTime.Name = "chkLocalTime"
        Me.chkLocalTime.Size = New System.Drawing.Size(86, 17)
        Me.chkLocalTime.TabIndex = 85
        Me.chkLocalTime.Text = " Local Times"
        Me.chkLocalTime.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbRefNo)
        Me.GroupBox5.Controls.Add(Me.rbTitle)
        Me.GroupBox5.Location = New System.Drawing.Point(859, 78)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(122, 31)
        Me.GroupBox5.TabIndex = 282
        Me.GroupBox5.TabStop = False
        '
        'rbRefNo
        '
        Me.rbRefNo.AutoSize = True
        Me.rbRefNo.Location = New System.Drawing.Point(59, 10)
        Me.rbRefNo.Name = "rbRefNo"
        Me.rbRefNo.Size = New System.Drawing.Size(62, 17)
        Me.rbRefNo.TabIndex = 80
        Me.rbRefNo.TabStop = True
        Me.rbRefNo.Text = "Ref No."
        Me.rbRefNo.UseVisualStyleBackColor = True
        '
        'rbTitle
        '
        Me.rbTitle.AutoSize = True
        Me.rbTitle.Location = New System.Drawing.Point(11, 10)
        Me.rbTitle.Name = "rbTitle"
        Me.rbTitle.Size = New System.Drawing.Size(45, 17)
        Me.rbTitle.TabIndex = 79
        Me.rbTitle.TabStop = True
        Me.rbTitle.Text = "Title"
        Me.rbTitle.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(786, 90)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 81
        Me.Label16.Text = "Sequence by"
        '
        'lblCallSign
        '
        Me.lblCallSign.AutoSize = True
        Me.lblCallSign.Location = New System.Drawing.Point(917, 228)
        Me.lblCallSign.Name = "lblCallSign"
        Me.lblCallSign.Size = New System.Drawing.Size(67, 13)
        Me.lblCallSign.TabIndex = 284
        Me.lblCallSign.Text = "ATC Callsign"
        '
        'lblLGListChanged
        '
        Me.lblLGListChanged.AutoSize = True
        Me.lblLGListChanged.ForeColor = System.Drawing.Color.Red
        Me.lblLGListChanged.Location = New System.Drawing.Point(860, 277)
        Me.lblLGListChanged.Name = "lblLGListChanged"
        Me.lblLGListChanged.Size = New System.Drawing.Size(28, 13)
        Me.lblLGListChanged.TabIndex = 245
        Me.lblLGListChanged.Text = "###"
        Me.lblLGListChanged.Visible = False
        '
        'lblFPListChanged
        '
        Me.lblFPListChanged.AutoSize = True
        Me.lblFPListChanged.ForeColor = System.Drawing.Color.Red
        Me.lblFPListChanged.Location = New System.Drawing.Point(177, 36)
        Me.lblFPListChanged.Name = "lblFPListChanged"
        Me.lblFPListChanged.Size = New System.Drawing.Size(28, 13)
        Me.lblFPListChanged.TabIndex = 239
        Me.lblFPListChanged.Text = "###"
        Me.lblFPListChanged.Visible = False
        '
        'lblACListChanged
        '
        Me.lblACListChanged.AutoSize = True
        Me.lblACListChanged.ForeColor = System.Drawing.Color.Red
        Me.lblACListChanged.Location = New System.Drawing.Point(877, 36)
        Me.lblACListChanged.Name = "lblACListChanged"
        Me.lblACListChanged.Size = New System.Drawing.Size(28, 13)
        Me.lblACListChanged.TabIndex = 249
        Me.lblACListChanged.Text = "###"
        Me.lblACListChanged.Visible = False
        '
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Location = New System.Drawing.Point(729, 200)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(47, 13)
        Me.lblDuration.TabIndex = 257
        Me.lblDuration.Text = "Duration"
        '
        'tbDuration
        '
        Me.tbDuration.Location = New System.Drawing.Point(780, 196)
        Me.tbDuration.Name = "tbDuration"
        Me.tbDuration.ReadOnly = True
        Me.tbDuration.Size = New System.Drawing.Size(40, 20)
        Me.tbDuration.TabIndex = 260
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbVFR)
        Me.GroupBox3.Controls.Add(Me.rbIFR)
        Me.GroupBox3.Location = New System.Drawing.Point(932, 127)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(55, 45)
        Me.GroupBox3.TabIndex = 244
        Me.GroupBox3.TabStop = False
        '
        'rbVFR
        '
        Me.rbVFR.AutoSize = True
        Me.rbVFR.Location = New System.Drawing.Point(6, 25)
        Me.rbVFR.Name = "rbVFR"
        Me.rbVFR.Size = New System.Drawing.Size(46, 17)
        Me.rbVFR.TabIndex = 1
        Me.rbVFR.TabStop = True
        Me.rbVFR.Text = "VFR"
        Me.rbVFR.UseVisualStyleBackColor = True
        '
        'rbIFR
        '
        Me.rbIFR.AutoSize = True
        Me.rbIFR.Location = New System.Drawing.Point(6, 8)
        Me.rbIFR.Name = "rbIFR"
        Me.rbIFR.Size = New System.Drawing.Size(42, 17)
        Me.rbIFR.TabIndex = 0
        Me.rbIFR.TabStop = True
        Me.rbIFR.Text = "IFR"
        Me.rbIFR.UseVisualStyleBackColor = True
        '
        'btnLegInsert
        '
        Me.btnLegInsert.Location = New System.Drawing.Point(892, 421)
        Me.btnLegInsert.Name = "btnLegInsert"
        Me.btnLegInsert.Size = New System.Drawing.Size(95, 29)
        Me.btnLegInsert.TabIndex = 250
        Me.btnLegInsert.Text = "&Insert Leg"
        Me.btnLegInsert.UseVisualStyleBackColor = True
        '
        'lblDist
        '
        Me.lblDist.AutoSize = True
        Me.lblDist.Location = New System.Drawing.Point(605, 200)
        Me.lblDist.Name = "lblDist"
        Me.lblDist.Size = New System.Drawing.Size(72, 13)
        Me.lblDist.TabIndex = 254
        Me.lblDist.Text = "Distance (nm)"
        '
        'lblETA
        '
        Me.lblETA.AutoSize = True
        Me.lblETA.Location = New System.Drawing.Point(834, 199)
        Me.lblETA.Name = "lblETA"
        Me.lblETA.Size = New System.Drawing.Size(28, 13)
        Me.lblETA.TabIndex = 261
        Me.lblETA.Text = "ETA"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbWeek)
        Me.GroupBox1.Controls.Add(Me.rb24Hr)
        Me.GroupBox1.Controls.Add(Me.rb12Hr)
        Me.GroupBox1.Controls.Add(Me.rb8Hr)
        Me.GroupBox1.Controls.Add(Me.rb6Hr)
        Me.GroupBox1.Controls.Add(Me.rb4Hr)
        Me.GroupBox1.Controls.Add(Me.rb2Hr)
        Me.GroupBox1.Controls.Add(Me.rb1Hr)
        Me.GroupBox1.Location = New System.Drawing.Point(532, 142)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(387, 30)
        Me.GroupBox1.TabIndex = 243
        Me.GroupBox1.TabStop = False
        '
        'rbWeek
        '
        Me.rbWeek.AutoSize = True
        Me.rbWeek.Location = New System.Drawing.Point(332, 8)
        Me.rbWeek.Name = "rbWeek"
        Me.rbWeek.Size = New System.Drawing.Size(54, 17)
        Me.rbWeek.TabIndex = 7
        Me.rbWeek.TabStop = True
        Me.rbWeek.Text = "Week"
        Me.rbWeek.UseVisualStyleBackColor = True
        '
        'rb24Hr
        '
        Me.rb24Hr.AutoSize = True
        Me.rb24Hr.Location = New System.Drawing.Point(285, 8)
        Me.rb24Hr.Name = "rb24Hr"
        Me.rb24Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb24Hr.TabIndex = 5
        Me.rb24Hr.TabStop = True
        Me.rb24Hr.Text = "24hr"
        Me.rb24Hr.UseVisualStyleBackColor = True
        '
        'rb12Hr
        '
        Me.rb12Hr.AutoSize = True
        Me.rb12Hr.Location = New System.Drawing.Point(236, 9)
        Me.rb12Hr.Name = "rb12Hr"
        Me.rb12Hr.Size = New System.Drawing.Size(49, 17)
        Me.rb12Hr.TabIndex = 2
        Me.rb12Hr.TabStop = True
        Me.rb12Hr.Text = "12 hr"
        Me.rb12Hr.UseVisualStyleBackColor = True
        '
        'rb8Hr
        '
        Me.rb8Hr.AutoSize = True
        Me.rb8Hr.Location = New System.Drawing.Point(190, 9)
        Me.rb8Hr.Name = "rb8Hr"
        Me.rb8Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb8Hr.TabIndex = 1
        Me.rb8Hr.TabStop = True
        Me.rb8Hr.Text = "8 hr."
        Me.rb8Hr.UseVisualStyleBackColor = True
        '
        'rb6Hr
        '
        Me.rb6Hr.AutoSize = True
        Me.rb6Hr.Location = New System.Drawing.Point(143, 9)
        Me.rb6Hr.Name = "rb6Hr"
        Me.rb6Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb6Hr.TabIndex = 6
        Me.rb6Hr.TabStop = True
        Me.rb6Hr.Text = "6 hr."
        Me.rb6Hr.UseVisualStyleBackColor = True
        '
        'rb4Hr
        '
        Me.rb4Hr.AutoSize = True
        Me.rb4Hr.Location = New System.Drawing.Point(98, 9)
        Me.rb4Hr.Name = "rb4Hr"
        Me.rb4Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb4Hr.TabIndex = 4
        Me.rb4Hr.TabStop = True
        Me.rb4Hr.Text = "4 hr."
        Me.rb4Hr.UseVisualStyleBackColor = True
        '
        'rb2Hr
        '
        Me.rb2Hr.AutoSize = True
        Me.rb2Hr.Location = New System.Drawing.Point(52, 9)
        Me.rb2Hr.Name = "rb2Hr"
        Me.rb2Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb2Hr.TabIndex = 3
        Me.rb2Hr.TabStop = True
        Me.rb2Hr.Text = "2 hr."
        Me.rb2Hr.UseVisualStyleBackColor = True
        '
        'rb1Hr
        '
        Me.rb1Hr.AutoSize = True
        Me.rb1Hr.Location = New System.Drawing.Point(6, 9)
        Me.rb1Hr.Name = "rb1Hr"
        Me.rb1Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb1Hr.TabIndex = 0
        Me.rb1Hr.TabStop = True
        Me.rb1Hr.Text = "1 hr."
        Me.rb1Hr.UseVisualStyleBackColor = True
        '
        'tbETA
        '
        Me.tbETA.AcceptsTab = True
        Me.tbETA.Location = New System.Drawing.Point(866, 196)
        Me.tbETA.Name = "tbETA"
        Me.tbETA.ReadOnly = True
        Me.tbETA.Size = New System.Drawing.Size(50, 20)
        Me.tbETA.TabIndex = 263
        '
        'tbDist
        '
        Me.tbDist.Location = New System.Drawing.Point(683, 197)
        Me.tbDist.Name = "tbDist"
        Me.tbDist.ReadOnly = True
        Me.tbDist.Size = New System.Drawing.Size(40, 20)
        Me.tbDist.TabIndex = 256
        '
        'btnFPAdd
        '
        Me.btnFPAdd.Location = New System.Drawing.Point(527, 502)
        Me.btnFPAdd.Name = "btnFPAdd"
        Me.btnFPAdd.Size = New System.Drawing.Size(105, 30)
        Me.btnFPAdd.TabIndex = 234
        Me.btnFPAdd.Text = "Add FP To &List"
        Me.btnFPAdd.UseVisualStyleBackColor = True
        '
        'btnFPInsert
        '
        Me.btnFPInsert.Location = New System.Drawing.Point(646, 502)
        Me.btnFPInsert.Name = "btnFPInsert"
        Me.btnFPInsert.Size = New System.Drawing.Size(105, 30)
        Me.btnFPInsert.TabIndex = 236
        Me.btnFPInsert.Text = "Insert &FP in List"
        Me.btnFPInsert.UseVisualStyleBackColor = True
        '
        'btnLegAdd
        '
        Me.btnLegAdd.Location = New System.Drawing.Point(892, 378)
        Me.btnLegAdd.Name = "btnLegAdd"
        Me.btnLegAdd.Size = New System.Drawing.Size(95, 29)
        Me.btnLegAdd.TabIndex = 248
        Me.btnLegAdd.Text = "&Add Leg"
        Me.btnLegAdd.UseVisualStyleBackColor = True
        '
        'btnLegDelete
        '
        Me.btnLegDelete.Location = New System.Drawing.Point(892, 464)
        Me.btnLegDelete.Name = "btnLegDelete"
        Me.btnLegDelete.Size = New System.Drawing.Size(95, 29)
        Me.btnLegDelete.TabIndex = 252
        Me.btnLegDelete.Text = "&Delete Leg(s)"
        Me.btnLegDelete.UseVisualStyleBackColor = True
        '
        'btnLegSave
        '
        Me.btnLegSave.Location = New System.Drawing.Point(892, 294)
        Me.btnLegSave.Name = "btnLegSave"
        Me.btnLegSave.Size = New System.Drawing.Size(95, 29)
        Me.btnLegSave.TabIndex = 232
        Me.btnLegSave.Text = "&Save Edits "
        Me.btnLegSave.UseVisualStyleBackColor = True
        '
        'btnFPNew
        '
        Me.btnFPNew.Location = New System.Drawing.Point(767, 502)
        Me.btnFPNew.Name = "btnFPNew"
        Me.btnFPNew.Size = New System.Drawing.Size(105, 30)
        Me.btnFPNew.TabIndex = 233
        Me.btnFPNew.Text = "Start &New FP"
        Me.btnFPNew.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(684, 277)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(178, 13)
        Me.Label29.TabIndex = 281
        Me.Label29.Text = " S    M    T    W   T     F    S   FileRef"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(423, 277)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(264, 13)
        Me.Label24.TabIndex = 280
        Me.Label24.Text = "Departs     To         Arrives     Flight   TNG    Alt.   F/R  "
        '
        'btnFPSave
        '
        Me.btnFPSave.Location = New System.Drawing.Point(407, 502)
        Me.btnFPSave.Name = "btnFPSave"
        Me.btnFPSave.Size = New System.Drawing.Size(105, 30)
        Me.btnFPSave.TabIndex = 235
        Me.btnFPSave.Text = "&Update FP in List"
        Me.btnFPSave.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbF)
        Me.GroupBox4.Controls.Add(Me.rbR)
        Me.GroupBox4.Location = New System.Drawing.Point(924, 236)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(60, 45)
        Me.GroupBox4.TabIndex = 258
        Me.GroupBox4.TabStop = False
        '
        'rbF
        '
        Me.rbF.AutoSize = True
        Me.rbF.Location = New System.Drawing.Point(7, 8)
        Me.rbF.Name = "rbF"
        Me.rbF.Size = New System.Drawing.Size(39, 17)
        Me.rbF.TabIndex = 0
        Me.rbF.TabStop = True
        Me.rbF.Text = "FN"
        Me.rbF.UseVisualStyleBackColor = True
        '
        'rbR
        '
        Me.rbR.AutoSize = True
        Me.rbR.Location = New System.Drawing.Point(7, 24)
        Me.rbR.Name = "rbR"
        Me.rbR.Size = New System.Drawing.Size(48, 17)
        Me.rbR.TabIndex = 1
        Me.rbR.TabStop = True
        Me.rbR.Text = "Reg."
        Me.rbR.UseVisualStyleBackColor = True
        '
        'lblDOW
        '
        Me.lblDOW.AutoSize = True
        Me.lblDOW.Location = New System.Drawing.Point(411, 186)
        Me.lblDOW.Name = "lblDOW"
        Me.lblDOW.Size = New System.Drawing.Size(109, 13)
        Me.lblDOW.TabIndex = 267
        Me.lblDOW.Text = "S   M   T  W  T   F   S"
        '
        'lbAP
        '
        Me.lbAP.FormattingEnabled = True
        Me.lbAP.HorizontalScrollbar = True
        Me.lbAP.Location = New System.Drawing.Point(240, 110)
        Me.lbAP.Name = "lbAP"
        Me.lbAP.Size = New System.Drawing.Size(146, 394)
        Me.lbAP.Sorted = True
        Me.lbAP.TabIndex = 278
        '
        'lbLegs
        '
        Me.lbLegs.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lbLegs.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbLegs.FormattingEnabled = True
        Me.lbLegs.HorizontalExtent = 500
        Me.lbLegs.Location = New System.Drawing.Point(401, 294)
        Me.lbLegs.Name = "lbLegs"
        Me.lbLegs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbLegs.Size = New System.Drawing.Size(477, 199)
        Me.lbLegs.TabIndex = 279
        '
        'chkWed
        '
        Me.chkWed.AutoSize = True
        Me.chkWed.Location = New System.Drawing.Point(460, 203)
        Me.chkWed.Name = "chkWed"
        Me.chkWed.Size = New System.Drawing.Size(15, 14)
        Me.chkWed.TabIndex = 271
        Me.chkWed.UseVisualStyleBackColor = True
        '
        'chkSat
        '
        Me.chkSat.AutoSize = True
        Me.chkSat.Location = New System.Drawing.Point(506, 203)
        Me.chkSat.Name = "chkSat"
        Me.chkSat.Size = New System.Drawing.Size(15, 14)
        Me.chkSat.TabIndex = 274
        Me.chkSat.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(272, 87)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(93, 13)
        Me.Label20.TabIndex = 276
        Me.Label20.Text = "AIRPORT LIST"
        '
        'chkFri
        '
        Me.chkFri.AutoSize = True
        Me.chkFri.Location = New System.Drawing.Point(491, 203)
        Me.chkFri.Name = "chkFri"
        Me.chkFri.Size = New System.Drawing.Size(15, 14)
        Me.chkFri.TabIndex = 273
        Me.chkFri.UseVisualStyleBackColor = True
        '
        'chkThu
        '
        Me.chkThu.AutoSize = True
        Me.chkThu.Location = New System.Drawing.Point(475, 203)
        Me.chkThu.Name = "chkThu"
        Me.chkThu.Size = New System.Drawing.Size(15, 14)
        Me.chkThu.TabIndex = 272
        Me.chkThu.UseVisualStyleBackColor = True
        '
        'chkTue
        '
        Me.chkTue.AutoSize = True
        Me.chkTue.Location = New System.Drawing.Point(444, 203)
        Me.chkTue.Name = "chkTue"
        Me.chkTue.Size = New System.Drawing.Size(15, 14)
        Me.chkTue.TabIndex = 270
        Me.chkTue.UseVisualStyleBackColor = True
        '
        'chkMon
        '
        Me.chkMon.AutoSize = True
        Me.chkMon.Location = New System.Drawing.Point(426, 203)
        Me.chkMon.Name = "chkMon"
        Me.chkMon.Size = New System.Drawing.Size(15, 14)
        Me.chkMon.TabIndex = 269
        Me.chkMon.UseVisualStyleBackColor = True
        '
        'chkSun
        '
        Me.chkSun.AllowDrop = True
        Me.chkSun.AutoSize = True
        Me.chkSun.Location = New System.Drawing.Point(409, 203)
        Me.chkSun.Name = "chkSun"
        Me.chkSun.Size = New System.Drawing.Size(15, 14)
        Me.chkSun.TabIndex = 268
        Me.chkSun.UseVisualStyleBackColor = True
        '
        'lblFN
        '
        Me.lblFN.AutoSize = True
        Me.lblFN.Location = New System.Drawing.Point(400, 228)
        Me.lblFN.Name = "lblFN"
        Me.lblFN.Size = New System.Drawing.Size(52, 13)
        Me.lblFN.TabIndex = 259
        Me.lblFN.Text = "Flight No."
        '
        'tbFN
        '
        Me.tbFN.Location = New System.Drawing.Point(400, 244)
        Me.tbFN.Name = "tbFN"
        Me.tbFN.Size = New System.Drawing.Size(52, 20)
        Me.tbFN.TabIndex = 226
        '
        'tbAlt
        '
        Me.tbAlt.Location = New System.Drawing.Point(868, 244)
        Me.tbAlt.Name = "tbAlt"
        Me.tbAlt.Size = New System.Drawing.Size(42, 20)
        Me.tbAlt.TabIndex = 231
        '
        'lblLevel
        '
        Me.lblLevel.AutoSize = True
        Me.lblLevel.Location = New System.Drawing.Point(407, 153)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(83, 13)
        Me.lblLevel.TabIndex = 240
        Me.lblLevel.Text = "Active Level (%)"
        '
        'tbLevel
        '
        Me.tbLevel.Location = New System.Drawing.Point(494, 150)
        Me.tbLevel.Name = "tbLevel"
        Me.tbLevel.Size = New System.Drawing.Size(24, 20)
        Me.tbLevel.TabIndex = 241
        '
        'lblDepTime
        '
        Me.lblDepTime.AutoSize = True
        Me.lblDepTime.Location = New System.Drawing.Point(584, 228)
        Me.lblDepTime.Name = "lblDepTime"
        Me.lblDepTime.Size = New System.Drawing.Size(80, 13)
        Me.lblDepTime.TabIndex = 264
        Me.lblDepTime.Text = "Departure Time"
        '
        'lblOrig
        '
        Me.lblOrig.AutoSize = True
        Me.lblOrig.Location = New System.Drawing.Point(505, 228)
        Me.lblOrig.Name = "lblOrig"
        Me.lblOrig.Size = New System.Drawing.Size(30, 13)
        Me.lblOrig.TabIndex = 262
        Me.lblOrig.Text = "From"
        '
        'lblAlt
        '
        Me.lblAlt.AutoSize = True
        Me.lblAlt.Location = New System.Drawing.Point(866, 228)
        Me.lblAlt.Name = "lblAlt"
        Me.lblAlt.Size = New System.Drawing.Size(49, 13)
        Me.lblAlt.TabIndex = 275
        Me.lblAlt.Text = "Alt.('00's)"
        '
        'lblArrTime
        '
        Me.lblArrTime.AutoSize = True
        Me.lblArrTime.Location = New System.Drawing.Point(788, 228)
        Me.lblArrTime.Name = "lblArrTime"
        Me.lblArrTime.Size = New System.Drawing.Size(71, 13)
        Me.lblArrTime.TabIndex = 266
        Me.lblArrTime.Text = "Override ETA"
        '
        'lblDest
        '
        Me.lblDest.AutoSize = True
        Me.lblDest.Location = New System.Drawing.Point(709, 228)
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Size = New System.Drawing.Size(20, 13)
        Me.lblDest.TabIndex = 265
        Me.lblDest.Text = "To"
        '
        'tbDepTime
        '
        Me.tbDepTime.AllowDrop = True
        Me.tbDepTime.Location = New System.Drawing.Point(591, 244)
        Me.tbDepTime.Name = "tbDepTime"
        Me.tbDepTime.Size = New System.Drawing.Size(65, 20)
        Me.tbDepTime.TabIndex = 228
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(546, 126)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(207, 13)
        Me.Label2.TabIndex = 242
        Me.Label2.Text = "FLIGHT PLAN EDITOR / LEG LIST"
        '
        'tbUserETA
        '
        Me.tbUserETA.Location = New System.Drawing.Point(792, 244)
        Me.tbUserETA.Name = "tbUserETA"
        Me.tbUserETA.Size = New System.Drawing.Size(64, 20)
        Me.tbUserETA.TabIndex = 230
        '
        'tbDest
        '
        Me.tbDest.Location = New System.Drawing.Point(669, 244)
        Me.tbDest.Name = "tbDest"
        Me.tbDest.Size = New System.Drawing.Size(110, 20)
        Me.tbDest.TabIndex = 229
        '
        'tbOrig
        '
        Me.tbOrig.Location = New System.Drawing.Point(467, 244)
        Me.tbOrig.Name = "tbOrig"
        Me.tbOrig.Size = New System.Drawing.Size(110, 20)
        Me.tbOrig.TabIndex = 227
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(772, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 13)
        Me.Label8.TabIndex = 247
        Me.Label8.Text = "AIRCRAFT LIST"
        '
        'lblTailNumber
        '
        Me.lblTailNumber.AutoSize = True
        Me.lblTailNumber.Location = New System.Drawing.Point(683, 90)
        Me.lblTailNumber.Name = "lblTailNumber"
        Me.lblTailNumber.Size = New System.Drawing.Size(30, 13)
        Me.lblTailNumber.TabIndex = 251
        Me.lblTailNumber.Text = "Reg."
        '
        'tbTailNumber
        '
        Me.tbTailNumber.Location = New System.Drawing.Point(713, 87)
        Me.tbTailNumber.Name = "tbTailNumber"
        Me.tbTailNumber.Size = New System.Drawing.Size(55, 20)
        Me.tbTailNumber.TabIndex = 253
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(57, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 13)
        Me.Label1.TabIndex = 238
        Me.Label1.Text = "FLIGHT PLAN LIST"
        '
        'cbAC
        '
        Me.cbAC.DropDownHeight = 250
        Me.cbAC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAC.FormattingEnabled = True
        Me.cbAC.IntegralHeight = False
        Me.cbAC.Location = New System.Drawing.Point(683, 55)
        Me.cbAC.Name = "cbAC"
        Me.cbAC.Size = New System.Drawing.Size(299, 21)
        Me.cbAC.TabIndex = 246
        '
        'lbFP
        '
        Me.lbFP.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lbFP.FormattingEnabled = True
        Me.lbFP.HorizontalExtent = -1
        Me.lbFP.HorizontalScrollbar = True
        Me.lbFP.Location = New System.Drawing.Point(16, 58)
        Me.lbFP.Name = "lbFP"
        Me.lbFP.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbFP.Size = New System.Drawing.Size(209, 472)
        Me.lbFP.TabIndex = 237
        Me.lbFP.UseTabStops = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuFP, Me.mnuAircraft, Me.mnuAirports, Me.mnuOptions, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1003, 24)
        Me.MenuStrip1.TabIndex = 299
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_Open_Text, Me.mnuFile_Open_Traffic, Me.mnuFile_Merge, Me.mnuFile_Reload, Me.ToolStripSeparator3, Me.mnuFile_Save, Me.mnuFile_SaveAs, Me.mnuFile_Compile, Me.mnuFile_CompileAgain, Me.ToolStripSeparator15, Me.mnuFile_Traffic_Validate, Me.mnuFile_Traffic_FindFS9, Me.mnuFile_Traffic_Convert, Me.mnuFile_Traffic_Restore, Me.mnuFile_Traffic_MissingACs, Me.mnuFile_Traffic_UnusedACs, Me.mnuFile_CheckVisit, Me.ToolStripSeparator22, Me.mnuFile_Traffic_IsACUsed, Me.mnuFile_Traffic_WhereACUsed, Me.ToolStripSeparator14, Me.mnuFile_Exit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(42, 20)
        Me.mnuFile.Text = "Files"
        '
        'mnuFile_Open_Text
        '
        Me.mnuFile_Open_Text.Name = "mnuFile_Open_Text"
        Me.mnuFile_Open_Text.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Open_Text.Text = "Open &Flight Plan File (.txt or .zip)"
        '
        'mnuFile_Open_Traffic
        '
        Me.mnuFile_Open_Traffic.Name = "mnuFile_Open_Traffic"
        Me.mnuFile_Open_Traffic.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Open_Traffic.Text = "Open &Traffic File (.bgl)"
        '
        'mnuFile_Merge
        '
        Me.mnuFile_Merge.Name = "mnuFile_Merge"
        Me.mnuFile_Merge.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Merge.Text = "&Merge      """
        '
        'mnuFile_Reload
        '
        Me.mnuFile_Reload.Name = "mnuFile_Reload"
        Me.mnuFile_Reload.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Reload.Text = "Reload &Previous File"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(289, 6)
        '
        'mnuFile_Save
        '
        Me.mnuFile_Save.Name = "mnuFile_Save"
        Me.mnuFile_Save.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Save.Text = "&Save File Set"
        '
        'mnuFile_SaveAs
        '
        Me.mnuFile_SaveAs.Name = "mnuFile_SaveAs"
        Me.mnuFile_SaveAs.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_SaveAs.Text = "Save File Set As . . ."
        '
        'mnuFile_Compile
        '
        Me.mnuFile_Compile.Name = "mnuFile_Compile"
        Me.mnuFile_Compile.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Compile.Text = "&Compile Traffic File and Save"
        '
        'mnuFile_CompileAgain
        '
        Me.mnuFile_CompileAgain.Name = "mnuFile_CompileAgain"
        Me.mnuFile_CompileAgain.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_CompileAgain.Text = "Compile &Again"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(289, 6)
        '
        'mnuFile_Traffic_Validate
        '
        Me.mnuFile_Traffic_Validate.Name = "mnuFile_Traffic_Validate"
        Me.mnuFile_Traffic_Validate.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_Validate.Text = "Validate Traffic Files"
        '
        'mnuFile_Traffic_FindFS9
        '
        Me.mnuFile_Traffic_FindFS9.Name = "mnuFile_Traffic_FindFS9"
        Me.mnuFile_Traffic_FindFS9.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_FindFS9.Text = "Find FS9 Traffic Files"
        '
        'mnuFile_Traffic_Convert
        '
        Me.mnuFile_Traffic_Convert.Name = "mnuFile_Traffic_Convert"
        Me.mnuFile_Traffic_Convert.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_Convert.Text = "Convert FS9 Traffic Files to FSX"
        '
        'mnuFile_Traffic_Restore
        '
        Me.mnuFile_Traffic_Restore.Name = "mnuFile_Traffic_Restore"
        Me.mnuFile_Traffic_Restore.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_Restore.Text = "Restore A/C Cruise Speeds in Traffic Files"
        '
        'mnuFile_Traffic_MissingACs
        '
        Me.mnuFile_Traffic_MissingACs.Name = "mnuFile_Traffic_MissingACs"
        Me.mnuFile_Traffic_MissingACs.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_MissingACs.Text = "Identify Missing Aircraft in Traffic Files"
        '
        'mnuFile_Traffic_UnusedACs
        '
        Me.mnuFile_Traffic_UnusedACs.Name = "mnuFile_Traffic_UnusedACs"
        Me.mnuFile_Traffic_UnusedACs.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_UnusedACs.Text = "Identify Aircraft Not Used in Traffic Files"
        '
        'mnuFile_CheckVisit
        '
        Me.mnuFile_CheckVisit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbCheckVisit})
        Me.mnuFile_CheckVisit.Name = "mnuFile_CheckVisit"
        Me.mnuFile_CheckVisit.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_CheckVisit.Text = "Identify Aircraft that Visit Selected Airport"
        '
        'tbCheckVisit
        '
        Me.tbCheckVisit.Name = "tbCheckVisit"
        Me.tbCheckVisit.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(289, 6)
        '
        'mnuFile_Traffic_IsACUsed
        '
        Me.mnuFile_Traffic_IsACUsed.Name = "mnuFile_Traffic_IsACUsed"
        Me.mnuFile_Traffic_IsACUsed.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_IsACUsed.Text = "Check If Aircraft Used in Traffic Files"
        '
        'mnuFile_Traffic_WhereACUsed
        '
        Me.mnuFile_Traffic_WhereACUsed.Name = "mnuFile_Traffic_WhereACUsed"
        Me.mnuFile_Traffic_WhereACUsed.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_WhereACUsed.Text = "List Traffic Files in Which Aircraft Used"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(289, 6)
        '
        'mnuFile_Exit
        '
        Me.mnuFile_Exit.Name = "mnuFile_Exit"
        Me.mnuFile_Exit.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Exit.Text = "Exit"
        '
        'mnuFP
        '
        Me.mnuFP.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFP_New, Me.ToolStripSeparator8, Me.mnuFP_TextEditor, Me.mnuFP_FindReplace, Me.mnuFP_DeleteSelected, Me.mnuFP_Clear, Me.ToolStripSeparator27, Me.mnuFP_Validate, Me.mnuFP_Convert, Me.mnuFP_Subset, Me.ToolStripSeparator6, Me.mnuFP_TimeTable, Me.ToolStripSeparator17, Me.mnuFP_AdjustETA, Me.mnuFP_AdjustETD, Me.mnuFP_Advance, Me.mnuFP_Retard, Me.mnuFP_AdjustDays, Me.mnuFP_Normalize, Me.ToolStripSeparator21, Me.mnuFP_Sit_Minimum, Me.mnuFP_ETDPreset})
        Me.mnuFP.Name = "mnuFP"
        Me.mnuFP.Size = New System.Drawing.Size(80, 20)
        Me.mnuFP.Text = "Flight Plans"
        '
        'mnuFP_New
        '
        Me.mnuFP_New.Name = "mnuFP_New"
        Me.mnuFP_New.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_New.Text = "Start &New File Set"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(316, 6)
        '
        'mnuFP_TextEditor
        '
        Me.mnuFP_TextEditor.Name = "mnuFP_TextEditor"
        Me.mnuFP_TextEditor.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_TextEditor.Text = "Selected FP to Text Editor"
        '
        'mnuFP_FindReplace
        '
        Me.mnuFP_FindReplace.Name = "mnuFP_FindReplace"
        Me.mnuFP_FindReplace.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_FindReplace.Text = "Find / Replace"
        '
        'mnuFP_DeleteSelected
        '
        Me.mnuFP_DeleteSelected.Name = "mnuFP_DeleteSelected"
        Me.mnuFP_DeleteSelected.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_DeleteSelected.Text = "Delete Selected Flight Plans"
        '
        'mnuFP_Clear
        '
        Me.mnuFP_Clear.Name = "mnuFP_Clear"
        Me.mnuFP_Clear.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Clear.Text = "Delete All Flight Plans"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(316, 6)
        '
        'mnuFP_Validate
        '
        Me.mnuFP_Validate.Name = "mnuFP_Validate"
        Me.mnuFP_Validate.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Validate.Text = "&Validate"
        '
        'mnuFP_Convert
        '
        Me.mnuFP_Convert.Name = "mnuFP_Convert"
        Me.mnuFP_Convert.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Convert.Text = "&Convert Airports for FSX"
        '
        'mnuFP_Subset
        '
        Me.mnuFP_Subset.Name = "mnuFP_Subset"
        Me.mnuFP_Subset.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Subset.Text = "&Subset"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(316, 6)
        '
        'mnuFP_TimeTable
        '
        Me.mnuFP_TimeTable.Name = "mnuFP_TimeTable"
        Me.mnuFP_TimeTable.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_TimeTable.Text = "&Time Table"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(316, 6)
        '
        'mnuFP_AdjustETA
        '
        Me.mnuFP_AdjustETA.Name = "mnuFP_AdjustETA"
        Me.mnuFP_AdjustETA.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_AdjustETA.Text = "Adjust &ETAs to Reflect A/C Cruise Speeds"
        '
        'mnuFP_AdjustETD
        '
        Me.mnuFP_AdjustETD.Name = "mnuFP_AdjustETD"
        Me.mnuFP_AdjustETD.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_AdjustETD.Text = "Adjust &Departure Times for Standard Sit-Times"
        '
        'mnuFP_Advance
        '
        Me.mnuFP_Advance.Name = "mnuFP_Advance"
        Me.mnuFP_Advance.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Advance.Text = "&Advance to Summer Time"
        '
        'mnuFP_Retard
        '
        Me.mnuFP_Retard.Name = "mnuFP_Retard"
        Me.mnuFP_Retard.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Retard.Text = "&Retard to Standard Time"
        '
        'mnuFP_AdjustDays
        '
        Me.mnuFP_AdjustDays.Name = "mnuFP_AdjustDays"
        Me.mnuFP_AdjustDays.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_AdjustDays.Text = "Adjust &Day-Encoding"
        '
        'mnuFP_Normalize
        '
        Me.mnuFP_Normalize.Name = "mnuFP_Normalize"
        Me.mnuFP_Normalize.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Normalize.Text = "Adjust Activity &Levels"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(316, 6)
        '
        'mnuFP_Sit_Minimum
        '
        Me.mnuFP_Sit_Minimum.CheckOnClick = True
        Me.mnuFP_Sit_Minimum.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbSit_Minimum})
        Me.mnuFP_Sit_Minimum.Name = "mnuFP_Sit_Minimum"
        Me.mnuFP_Sit_Minimum.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_Sit_Minimum.Text = "Minimum Time Arr->Dep (min.)"
        '
        'tbSit_Minimum
        '
        Me.tbSit_Minimum.Name = "tbSit_Minimum"
        Me.tbSit_Minimum.Size = New System.Drawing.Size(100, 23)
        '
        'mnuFP_ETDPreset
        '
        Me.mnuFP_ETDPreset.CheckOnClick = True
        Me.mnuFP_ETDPreset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbETDPreset})
        Me.mnuFP_ETDPreset.Name = "mnuFP_ETDPreset"
        Me.mnuFP_ETDPreset.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_ETDPreset.Text = "ETD Preset/Standard Sit-Time (min.)"
        '
        'tbETDPreset
        '
        Me.tbETDPreset.Name = "tbETDPreset"
        Me.tbETDPreset.Size = New System.Drawing.Size(100, 23)
        '
        'mnuAircraft
        '
        Me.mnuAircraft.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAC_Clear, Me.ToolStripSeparator2, Me.mnuAC_Load, Me.mnuAC_Merge, Me.ToolStripSeparator1, Me.mnuAC_AddSingle, Me.mnuAC_BulkAdd, Me.mnuAC_Modify, Me.mnuAC_Substitute, Me.mnuAC_Renumber, Me.mnuAC_RestoreCruise, Me.ToolStripSeparator9, Me.mnuAC_DeleteSelected, Me.mnuAC_Delete, Me.mnuAC_DeleteUnused, Me.ToolStripSeparator5, Me.mnuAC_Save, Me.mnuAC_SaveAs, Me.ToolStripSeparator18, Me.mnuAC_OpenEditor, Me.mnuAC_TextEditor, Me.mnuAC_CheckMissing, Me.mnuAC_CheckDuplicates, Me.mnuAC_FindACInTraffic})
        Me.mnuAircraft.Name = "mnuAircraft"
        Me.mnuAircraft.Size = New System.Drawing.Size(58, 20)
        Me.mnuAircraft.Text = "Aircraft"
        '
        'mnuAC_Clear
        '
        Me.mnuAC_Clear.Name = "mnuAC_Clear"
        Me.mnuAC_Clear.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Clear.Text = "&Clear Aircraft List"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(280, 6)
        '
        'mnuAC_Load
        '
        Me.mnuAC_Load.Name = "mnuAC_Load"
        Me.mnuAC_Load.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Load.Text = "&Load New Aircraft List (.txt or .bgl)"
        '
        'mnuAC_Merge
        '
        Me.mnuAC_Merge.Name = "mnuAC_Merge"
        Me.mnuAC_Merge.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Merge.Text = "&Merge with Aircraft List    """
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(280, 6)
        '
        'mnuAC_AddSingle
        '
        Me.mnuAC_AddSingle.Name = "mnuAC_AddSingle"
        Me.mnuAC_AddSingle.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_AddSingle.Text = "&Add Single Aircraft to List"
        '
        'mnuAC_BulkAdd
        '
        Me.mnuAC_BulkAdd.Name = "mnuAC_BulkAdd"
        Me.mnuAC_BulkAdd.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_BulkAdd.Text = "&Bulk-Add Aircraft to List"
        '
        'mnuAC_Modify
        '
        Me.mnuAC_Modify.Name = "mnuAC_Modify"
        Me.mnuAC_Modify.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Modify.Text = "Modify &Selected Aircraft"
        '
        'mnuAC_Substitute
        '
        Me.mnuAC_Substitute.Name = "mnuAC_Substitute"
        Me.mnuAC_Substitute.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Substitute.Text = "Substitute Selected Aircraft"
        '
        'mnuAC_Renumber
        '
        Me.mnuAC_Renumber.Name = "mnuAC_Renumber"
        Me.mnuAC_Renumber.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Renumber.Text = "Re-&Number Aircraft in List"
        '
        'mnuAC_RestoreCruise
        '
        Me.mnuAC_RestoreCruise.Name = "mnuAC_RestoreCruise"
        Me.mnuAC_RestoreCruise.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_RestoreCruise.Text = "&Restore Cruise Speeds for Aircraft in List"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(280, 6)
        '
        'mnuAC_DeleteSelected
        '
        Me.mnuAC_DeleteSelected.Name = "mnuAC_DeleteSelected"
        Me.mnuAC_DeleteSelected.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_DeleteSelected.Text = "Delete &Single (Selected) Aircraft"
        '
        'mnuAC_Delete
        '
        Me.mnuAC_Delete.Name = "mnuAC_Delete"
        Me.mnuAC_Delete.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Delete.Text = "Delete &Multiple Aircraft"
        '
        'mnuAC_DeleteUnused
        '
        Me.mnuAC_DeleteUnused.Name = "mnuAC_DeleteUnused"
        Me.mnuAC_DeleteUnused.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_DeleteUnused.Text = "Delete &Unused Aircraft"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(280, 6)
        '
        'mnuAC_Save
        '
        Me.mnuAC_Save.Name = "mnuAC_Save"
        Me.mnuAC_Save.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_Save.Text = "Save Aircraft List"
        '
        'mnuAC_SaveAs
        '
        Me.mnuAC_SaveAs.Name = "mnuAC_SaveAs"
        Me.mnuAC_SaveAs.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_SaveAs.Text = "Save Aircraft List As . . ."
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(280, 6)
        '
        'mnuAC_OpenEditor
        '
        Me.mnuAC_OpenEditor.Name = "mnuAC_OpenEditor"
        Me.mnuAC_OpenEditor.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_OpenEditor.Text = "Open Aircraft Editor"
        '
        'mnuAC_TextEditor
        '
        Me.mnuAC_TextEditor.Name = "mnuAC_TextEditor"
        Me.mnuAC_TextEditor.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_TextEditor.Text = "Send Aircraft List to Text &Editor"
        '
        'mnuAC_CheckMissing
        '
        Me.mnuAC_CheckMissing.Name = "mnuAC_CheckMissing"
        Me.mnuAC_CheckMissing.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_CheckMissing.Text = "Check for Missing Aircraft and Textures"
        '
        'mnuAC_CheckDuplicates
        '
        Me.mnuAC_CheckDuplicates.Name = "mnuAC_CheckDuplicates"
        Me.mnuAC_CheckDuplicates.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_CheckDuplicates.Text = "Check for Duplicate Installed Aircraft"
        '
        'mnuAC_FindACInTraffic
        '
        Me.mnuAC_FindACInTraffic.Name = "mnuAC_FindACInTraffic"
        Me.mnuAC_FindACInTraffic.Size = New System.Drawing.Size(283, 22)
        Me.mnuAC_FindACInTraffic.Text = "&Find Selected Aircraft in Traffic Files"
        '
        'mnuAirports
        '
        Me.mnuAirports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAP_Find, Me.ToolStripSeparator10, Me.mnuAP_LocalTime, Me.mnuAP_Edit, Me.mnuAP_ConfirmTemp, Me.mnuAP_BulkUpdate, Me.ToolStripSeparator12, Me.mnuAP_GetAirports, Me.ToolStripSeparator19, Me.mnuAP_Show})
        Me.mnuAirports.Name = "mnuAirports"
        Me.mnuAirports.Size = New System.Drawing.Size(61, 20)
        Me.mnuAirports.Text = "Airports"
        '
        'mnuAP_Find
        '
        Me.mnuAP_Find.Name = "mnuAP_Find"
        Me.mnuAP_Find.Size = New System.Drawing.Size(254, 22)
        Me.mnuAP_Find.Text = "&Get Airport Information"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(251, 6)
        '
        'mnuAP_LocalTime
        '
        Me.mnuAP_LocalTime.Name = "mnuAP_LocalTime"
        Me.mnuAP_LocalTime.Size = New System.Drawing.Size(254, 22)
        Me.mnuAP_LocalTime.Text = "Change Local &Time Offset"
        '
        'mnuAP_Edit
        '
        Me.mnuAP_Edit.Name = "mnuAP_Edit"
        Me.mnuAP_Edit.Size = New System.Drawing.Size(254, 22)
        Me.mnuAP_Edit.Text = "&Edit/Add Airport"
        '
        'mnuAP_ConfirmTemp
        '
        Me.mnuAP_ConfirmTemp.Name = "mnuAP_ConfirmTemp"
        Me.mnuAP_ConfirmTemp.Size = New System.Drawing.Size(254, 22)
        Me.mnuAP_ConfirmTemp.Text = "&Confirm Temporary Airports"
        '
        'mnuAP_BulkUpdate
        '
        Me.mnuAP_BulkUpdate.Name = "mnuAP_BulkUpdate"
        Me.mnuAP_BulkUpdate.Size = New System.Drawing.Size(254, 22)
        Me.mnuAP_BulkUpdate.Text = "&Bulk Update"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(251, 6)
        '
        'mnuAP_GetAirports
        '
        Me.mnuAP_GetAirports.Name = "mnuAP_GetAirports"
        Me.mnuAP_GetAirports.Size = New System.Drawing.Size(254, 22)
        Me.mnuAP_GetAirports.Text = "&Find/Collect Airports"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(251, 6)
        '
        'mnuAP_Show
        '
        Me.mnuAP_Show.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAP_Show_Name, Me.mnuAP_Show_City, Me.mnuAP_Show_UTCOffset})
        Me.mnuAP_Show.Name = "mnuAP_Show"
        Me.mnuAP_Show.Size = New System.Drawing.Size(254, 22)
        Me.mnuAP_Show.Text = "Display Airport as ICAO/IATA and:"
        '
        'mnuAP_Show_Name
        '
        Me.mnuAP_Show_Name.Checked = True
        Me.mnuAP_Show_Name.CheckOnClick = True
        Me.mnuAP_Show_Name.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAP_Show_Name.Name = "mnuAP_Show_Name"
        Me.mnuAP_Show_Name.Size = New System.Drawing.Size(132, 22)
        Me.mnuAP_Show_Name.Text = "Name"
        '
        'mnuAP_Show_City
        '
        Me.mnuAP_Show_City.Checked = True
        Me.mnuAP_Show_City.CheckOnClick = True
        Me.mnuAP_Show_City.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAP_Show_City.Name = "mnuAP_Show_City"
        Me.mnuAP_Show_City.Size = New System.Drawing.Size(132, 22)
        Me.mnuAP_Show_City.Text = "City"
        '
        'mnuAP_Show_UTCOffset
        '
        Me.mnuAP_Show_UTCOffset.Checked = True
        Me.mnuAP_Show_UTCOffset.CheckOnClick = True
        Me.mnuAP_Show_UTCOffset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAP_Show_UTCOffset.Name = "mnuAP_Show_UTCOffset"
        Me.mnuAP_Show_UTCOffset.Size = New System.Drawing.Size(132, 22)
        Me.mnuAP_Show_UTCOffset.Text = "UTC Offset"
        '
        'mnuOptions
        '
        Me.mnuOptions.CheckOnClick = True
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions_ShowMainPanel, Me.mnuOptions_OpenMainPanel, Me.ToolStripSeparator11, Me.mnuOptions_Tooltips, Me.ToolStripSeparator4, Me.mnuOptions_Reload, Me.mnuOptions_Updates, Me.ToolStripSeparator24, Me.mnuOptions_AlwaysRenumberACs, Me.mnuOptions_UseACCfgCruiseSpeed, Me.mnuOptions_ShowMissingACs, Me.ToolStripSeparator7, Me.mnuOptions_IDNonStockAPs, Me.ToolStripSeparator25, Me.mnuOptions_Backup, Me.mnuOptions_CompileRaw, Me.mnuOptions_SuppressWarnings, Me.mnuOptions_AllDrives})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(61, 20)
        Me.mnuOptions.Text = "Options"
        '
        'mnuOptions_ShowMainPanel
        '
        Me.mnuOptions_ShowMainPanel.Name = "mnuOptions_ShowMainPanel"
        Me.mnuOptions_ShowMainPanel.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_ShowMainPanel.Text = "Show &Main Panel"
        '
        'mnuOptions_OpenMainPanel
        '
        Me.mnuOptions_OpenMainPanel.CheckOnClick = True
        Me.mnuOptions_OpenMainPanel.Name = "mnuOptions_OpenMainPanel"
        Me.mnuOptions_OpenMainPanel.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_OpenMainPanel.Text = "Open Main Panel on &Startup"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(263, 6)
        '
        'mnuOptions_Tooltips
        '
        Me.mnuOptions_Tooltips.CheckOnClick = True
        Me.mnuOptions_Tooltips.Name = "mnuOptions_Tooltips"
        Me.mnuOptions_Tooltips.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_Tooltips.Text = "Show &Tooltips"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(263, 6)
        '
        'mnuOptions_Reload
        '
        Me.mnuOptions_Reload.CheckOnClick = True
        Me.mnuOptions_Reload.Name = "mnuOptions_Reload"
        Me.mnuOptions_Reload.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_Reload.Text = "&Reload Last File on Start-up"
        '
        'mnuOptions_Updates
        '
        Me.mnuOptions_Updates.CheckOnClick = True
        Me.mnuOptions_Updates.Name = "mnuOptions_Updates"
        Me.mnuOptions_Updates.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_Updates.Text = "Check for &Updates At Startup"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(263, 6)
        '
        'mnuOptions_AlwaysRenumberACs
        '
        Me.mnuOptions_AlwaysRenumberACs.CheckOnClick = True
        Me.mnuOptions_AlwaysRenumberACs.Name = "mnuOptions_AlwaysRenumberACs"
        Me.mnuOptions_AlwaysRenumberACs.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_AlwaysRenumberACs.Text = "Always Renumber Aircraft"
        '
        'mnuOptions_UseACCfgCruiseSpeed
        '
        Me.mnuOptions_UseACCfgCruiseSpeed.CheckOnClick = True
        Me.mnuOptions_UseACCfgCruiseSpeed.Name = "mnuOptions_UseACCfgCruiseSpeed"
        Me.mnuOptions_UseACCfgCruiseSpeed.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_UseACCfgCruiseSpeed.Text = "Always Use Aircraft.cfg Cruise Speed"
        '
        'mnuOptions_ShowMissingACs
        '
        Me.mnuOptions_ShowMissingACs.CheckOnClick = True
        Me.mnuOptions_ShowMissingACs.Name = "mnuOptions_ShowMissingACs"
        Me.mnuOptions_ShowMissingACs.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_ShowMissingACs.Text = "&Highlight Missing ACs"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(263, 6)
        '
        'mnuOptions_IDNonStockAPs
        '
        Me.mnuOptions_IDNonStockAPs.CheckOnClick = True
        Me.mnuOptions_IDNonStockAPs.Name = "mnuOptions_IDNonStockAPs"
        Me.mnuOptions_IDNonStockAPs.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_IDNonStockAPs.Text = "Identify Non-Stock &Airports in FPs"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(263, 6)
        '
        'mnuOptions_Backup
        '
        Me.mnuOptions_Backup.CheckOnClick = True
        Me.mnuOptions_Backup.Name = "mnuOptions_Backup"
        Me.mnuOptions_Backup.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_Backup.Text = "Make &Backup Files"
        '
        'mnuOptions_CompileRaw
        '
        Me.mnuOptions_CompileRaw.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuOptions_CompileRaw.CheckOnClick = True
        Me.mnuOptions_CompileRaw.Name = "mnuOptions_CompileRaw"
        Me.mnuOptions_CompileRaw.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_CompileRaw.Text = "&Compile In ""Raw"" Mode"
        '
        'mnuOptions_SuppressWarnings
        '
        Me.mnuOptions_SuppressWarnings.CheckOnClick = True
        Me.mnuOptions_SuppressWarnings.Name = "mnuOptions_SuppressWarnings"
        Me.mnuOptions_SuppressWarnings.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_SuppressWarnings.Text = "Suppress &Warnings"
        '
        'mnuOptions_AllDrives
        '
        Me.mnuOptions_AllDrives.CheckOnClick = True
        Me.mnuOptions_AllDrives.Name = "mnuOptions_AllDrives"
        Me.mnuOptions_AllDrives.Size = New System.Drawing.Size(266, 22)
        Me.mnuOptions_AllDrives.Text = "Access All &Drives"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_Manual, Me.mnuHelp_About, Me.ToolStripSeparator26, Me.mnuHelp_CheckUpdate})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuHelp_Manual
        '
        Me.mnuHelp_Manual.Name = "mnuHelp_Manual"
        Me.mnuHelp_Manual.Size = New System.Drawing.Size(166, 22)
        Me.mnuHelp_Manual.Text = "User &Manual"
        '
        'mnuHelp_About
        '
        Me.mnuHelp_About.Name = "mnuHelp_About"
        Me.mnuHelp_About.Size = New System.Drawing.Size(166, 22)
        Me.mnuHelp_About.Text = "&About"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(163, 6)
        '
        'mnuHelp_CheckUpdate
        '
        Me.mnuHelp_CheckUpdate.Name = "mnuHelp_CheckUpdate"
        Me.mnuHelp_CheckUpdate.Size = New System.Drawing.Size(166, 22)
        Me.mnuHelp_CheckUpdate.Text = "Check for &Update"
        '
        'cmnuAC
        '
        Me.cmnuAC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuAC_Modify, Me.cmnuAC_AircraftEditor, Me.ToolStripSeparator13, Me.cmnuAC_Delete, Me.cmnuAC_DeleteSelected, Me.cmnuAC_DeleteUnused, Me.ToolStripSeparator16, Me.cmnuAC_TextEditor})
        Me.cmnuAC.Name = "cmnu_cbAC"
        Me.cmnuAC.Size = New System.Drawing.Size(202, 148)
        '
        'cmnuAC_Modify
        '
        Me.cmnuAC_Modify.Name = "cmnuAC_Modify"
        Me.cmnuAC_Modify.Size = New System.Drawing.Size(201, 22)
        Me.cmnuAC_Modify.Text = "Modify Selected Aircraft"
        '
        'cmnuAC_AircraftEditor
        '
        Me.cmnuAC_AircraftEditor.Name = "cmnuAC_AircraftEditor"
        Me.cmnuAC_AircraftEditor.Size = New System.Drawing.Size(201, 22)
        Me.cmnuAC_AircraftEditor.Text = "Open Aircraft Editor"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(198, 6)
        '
        'cmnuAC_Delete
        '
        Me.cmnuAC_Delete.Name = "cmnuAC_Delete"
        Me.cmnuAC_Delete.Size = New System.Drawing.Size(201, 22)
        Me.cmnuAC_Delete.Text = "Delete Aircraft"
        '
        'cmnuAC_DeleteSelected
        '
        Me.cmnuAC_DeleteSelected.Name = "cmnuAC_DeleteSelected"
        Me.cmnuAC_DeleteSelected.Size = New System.Drawing.Size(201, 22)
        Me.cmnuAC_DeleteSelected.Text = "Delete Selected Aircraft"
        '
        'cmnuAC_DeleteUnused
        '
        Me.cmnuAC_DeleteUnused.Name = "cmnuAC_DeleteUnused"
        Me.cmnuAC_DeleteUnused.Size = New System.Drawing.Size(201, 22)
        Me.cmnuAC_DeleteUnused.Text = "Delete Unused Aircraft"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(198, 6)
        '
        'cmnuAC_TextEditor
        '
        Me.cmnuAC_TextEditor.Name = "cmnuAC_TextEditor"
        Me.cmnuAC_TextEditor.Size = New System.Drawing.Size(201, 22)
        Me.cmnuAC_TextEditor.Text = "Send List to Text Editor"
        '
        'cmnuAP
        '
        Me.cmnuAP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuAP_AirportEditor, Me.cmnuAP_TimeOffset, Me.cmnuAP_AirportTree})
        Me.cmnuAP.Name = "cmnu_lbAP"
        Me.cmnuAP.Size = New System.Drawing.Size(210, 70)
        '
        'cmnuAP_AirportEditor
        '
        Me.cmnuAP_AirportEditor.Name = "cmnuAP_AirportEditor"
        Me.cmnuAP_AirportEditor.Size = New System.Drawing.Size(209, 22)
        Me.cmnuAP_AirportEditor.Text = "Open Airport Editor"
        '
        'cmnuAP_TimeOffset
        '
        Me.cmnuAP_TimeOffset.Name = "cmnuAP_TimeOffset"
        Me.cmnuAP_TimeOffset.Size = New System.Drawing.Size(209, 22)
        Me.cmnuAP_TimeOffset.Text = "Change Local Time offset"
        '
        'cmnuAP_AirportTree
        '
        Me.cmnuAP_AirportTree.Name = "cmnuAP_AirportTree"
        Me.cmnuAP_AirportTree.Size = New System.Drawing.Size(209, 22)
        Me.cmnuAP_AirportTree.Text = "AirportTree"
        '
        'cmnuFP
        '
        Me.cmnuFP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuFP_TextEditor, Me.cmnuFP_Timetable, Me.cmnuFP_Delete})
        Me.cmnuFP.Name = "cmnu_lbFP"
        Me.cmnuFP.Size = New System.Drawing.Size(187, 70)
        '
        'cmnuFP_TextEditor
        '
        Me.cmnuFP_TextEditor.AutoToolTip = True
        Me.cmnuFP_TextEditor.Name = "cmnuFP_TextEditor"
        Me.cmnuFP_TextEditor.Size = New System.Drawing.Size(186, 22)
        Me.cmnuFP_TextEditor.Text = "Open Text Editor"
        '
        'cmnuFP_Timetable
        '
        Me.cmnuFP_Timetable.Name = "cmnuFP_Timetable"
        Me.cmnuFP_Timetable.Size = New System.Drawing.Size(186, 22)
        Me.cmnuFP_Timetable.Text = "Timetable"
        '
        'cmnuFP_Delete
        '
        Me.cmnuFP_Delete.Name = "cmnuFP_Delete"
        Me.cmnuFP_Delete.Size = New System.Drawing.Size(186, 22)
        Me.cmnuFP_Delete.Text = "Delete Selected Items"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.Location = New System.Drawing.Point(260, 35)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(116, 13)
        Me.lblTarget.TabIndex = 302
        Me.lblTarget.Text = "TARGET VERSION"
        '
        'gbTarget
        '
        Me.gbTarget.Controls.Add(Me.rbFSX)
        Me.gbTarget.Controls.Add(Me.rbFS9)
        Me.gbTarget.Location = New System.Drawing.Point(255, 48)
        Me.gbTarget.Name = "gbTarget"
        Me.gbTarget.Size = New System.Drawing.Size(115, 33)
        Me.gbTarget.TabIndex = 303
        Me.gbTarget.TabStop = False
        '
        'rbFSX
        '
        Me.rbFSX.AutoSize = True
        Me.rbFSX.Location = New System.Drawing.Point(65, 10)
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
        Me.rbFS9.Location = New System.Drawing.Point(10, 11)
        Me.rbFS9.Name = "rbFS9"
        Me.rbFS9.Size = New System.Drawing.Size(44, 17)
        Me.rbFS9.TabIndex = 0
        Me.rbFS9.TabStop = True
        Me.rbFS9.Text = "FS9"
        Me.rbFS9.UseVisualStyleBackColor = True
        '
        'btnUpdateSelectedLegs
        '
        Me.btnUpdateSelectedLegs.Location = New System.Drawing.Point(892, 336)
        Me.btnUpdateSelectedLegs.Name = "btnUpdateSelectedLegs"
        Me.btnUpdateSelectedLegs.Size = New System.Drawing.Size(95, 29)
        Me.btnUpdateSelectedLegs.TabIndex = 304
        Me.btnUpdateSelectedLegs.Text = "Update Selected "
        Me.btnUpdateSelectedLegs.UseVisualStyleBackColor = True
        '
        'FPEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1003, 548)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.gbTarget)
        Me.Controls.Add(Me.lblTarget)
        Me.Controls.Add(Me.btnUpdateSelectedLegs)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lbCity)
        Me.Controls.Add(Me.chkUseIATA)
        Me.Controls.Add(Me.cbTimeZone)
        Me.Controls.Add(Me.lblTNG)
        Me.Controls.Add(Me.lblCons2)
        Me.Controls.Add(Me.chkTNG)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.lblCons1)
        Me.Controls.Add(Me.chkConsolidate)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.lblLGListChanged)
        Me.Controls.Add(Me.lblFPListChanged)
        Me.Controls.Add(Me.lblACListChanged)
        Me.Controls.Add(Me.lblCallSign)
        Me.Controls.Add(Me.lblDuration)
        Me.Controls.Add(Me.gbLocalTime)
        Me.Controls.Add(Me.tbDuration)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.lblDist)
        Me.Controls.Add(Me.lblETA)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tbETA)
        Me.Controls.Add(Me.tbDist)
        Me.Controls.Add(Me.btnFPAdd)
        Me.Controls.Add(Me.btnFPInsert)
        Me.Controls.Add(Me.btnFPNew)
        Me.Controls.Add(Me.btnLegSave)
        Me.Controls.Add(Me.btnLegInsert)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.btnFPSave)
        Me.Controls.Add(Me.lblDOW)
        Me.Controls.Add(Me.lbAP)
        Me.Controls.Add(Me.btnLegDelete)
        Me.Controls.Add(Me.lbLegs)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnLegAdd)
        Me.Controls.Add(Me.chkWed)
        Me.Controls.Add(Me.chkSat)
        Me.Controls.Add(Me.chkFri)
        Me.Controls.Add(Me.chkThu)
        Me.Controls.Add(Me.chkTue)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.chkMon)
        Me.Controls.Add(Me.chkSun)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.tbLevel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblFN)
        Me.Controls.Add(Me.tbFN)
        Me.Controls.Add(Me.tbAlt)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblTailNumber)
        Me.Controls.Add(Me.lblDepTime)
        Me.Controls.Add(Me.lblOrig)
        Me.Controls.Add(Me.lblAlt)
        Me.Controls.Add(Me.lblArrTime)
        Me.Controls.Add(Me.lblDest)
        Me.Controls.Add(Me.tbDepTime)
        Me.Controls.Add(Me.tbTailNumber)
        Me.Controls.Add(Me.tbUserETA)
        Me.Controls.Add(Me.tbDest)
        Me.Controls.Add(Me.tbOrig)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbAC)
        Me.Controls.Add(Me.lbFP)
        Me.Name = "FPEditor"
        Me.Text = "Flight Plan Editor"
        Me.gbLocalTime.ResumeLayout(False)
        Me.gbLocalTime.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.cmnuAC.ResumeLayout(False)
        Me.cmnuAP.ResumeLayout(False)
        Me.cmnuFP.ResumeLayout(False)
        Me.gbTarget.ResumeLayout(False)
        Me.gbTarget.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
