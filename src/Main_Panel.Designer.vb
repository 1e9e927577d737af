Partial Class Main_Panel
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tbPath_Source = New System.Windows.Forms.TextBox()
        Me.btnSelect_Path_Source = New System.Windows.Forms.Button()
        Me.btnSelect_Path_Save = New System.Windows.Forms.Button()
        Me.tbPath_Save = New System.Windows.Forms.TextBox()
        Me.chkMakeSLEntry = New System.Windows.Forms.CheckBox()
        Me.tbName_SLEntry = New System.Windows.Forms.TextBox()
        Me.lblName_SLEntry = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblInstallFor = New System.Windows.Forms.Label()
        Me.MainMenuBar = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Open_Text = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Open_Traffic = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Reload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Merge = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFile_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFile_Traffic_Validate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Traffic_FindFS9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Traffic_Convert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Traffic_Restore = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Traffic_MissingACs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Traffic_UnusedACs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_CheckVisit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFile_Traffic_WhereACUsed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Traffic_IsACUsed = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFile_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_EditList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFP_Validate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_Convert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_Subset = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFP_ArrDep = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFP_AdjustETA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_AdjustETD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_Advance = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_Retard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_AdjustDays = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFP_Normalize = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFP_Sit_Minimum = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbSit_Minimum = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuFP_ETDPreset = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbETDPreset = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuAC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAC_EditList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAC_OpenEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAC_MissingACs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAC_MissingTexture = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAC_CheckDuplicates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAC_Renumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAC_RestoreCruise = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAC_DeleteUnused = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAP_GetInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAP_Editor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAP_GetAirports = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions_OpenFPEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions_Reload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions_Updates = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions_ShowMissingACs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions_IDNonStockAPs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions_CompileRaw = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions_Backup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions_SuppressWarnings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions_AllDrives = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_Installer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp_UserManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp_CheckUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTrafficFile = New System.Windows.Forms.Label()
        Me.lblSceneryLibrary = New System.Windows.Forms.Label()
        Me.lblAirline = New System.Windows.Forms.Label()
        Me.lblCallsign = New System.Windows.Forms.Label()
        Me.lblSeason = New System.Windows.Forms.Label()
        Me.pbLogo = New System.Windows.Forms.PictureBox()
        Me.lblNumLegs = New System.Windows.Forms.Label()
        Me.lblNumFPs = New System.Windows.Forms.Label()
        Me.lbAC = New System.Windows.Forms.ListBox()
        Me.cmnuAC = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuAC_Show = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAC_Modify = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAC_Download = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAC_Install = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAC_Assign = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAC_Substitute = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAC_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAC_Replace = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRepaints = New System.Windows.Forms.Button()
        Me.gbTarget = New System.Windows.Forms.GroupBox()
        Me.rbFSX = New System.Windows.Forms.RadioButton()
        Me.rbFS9 = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbRefNo = New System.Windows.Forms.RadioButton()
        Me.rbTitle = New System.Windows.Forms.RadioButton()
        Me.btnSpecialLivery = New System.Windows.Forms.Button()
        Me.chkRenumber = New System.Windows.Forms.CheckBox()
        Me.btnSingleLivery = New System.Windows.Forms.Button()
        Me.btnInstallArchive = New System.Windows.Forms.Button()
        Me.chkUseACCfgCruiseSpeed = New System.Windows.Forms.CheckBox()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbCheckVisit = New System.Windows.Forms.ToolStripTextBox()
        Me.MainMenuBar.SuspendLayout()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuAC.SuspendLayout()
        Me.gbTarget.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbPath_Source
        '
        Me.tbPath_Source.Location = New System.Drawing.Point(23, 256)
        Me.tbPath_Source.Name = "tbPath_Source"
        Me.tbPath_Source.Size = New System.Drawing.Size(459, 20)
        Me.tbPath_Source.TabIndex = 2
        '
        'btnSelect_Path_Source
        '
        Me.btnSelect_Path_Source.Location = New System.Drawing.Point(501, 250)
        Me.btnSelect_Path_Source.Name = "btnSelect_Path_Source"
        Me.btnSelect_Path_Source.Size = New System.Drawing.Size(73, 30)
        Me.btnSelect_Path_Source.TabIndex = 3
        Me.btnSelect_Path_Source.Text = "Select"
        Me.btnSelect_Path_Source.UseVisualStyleBackColor = True
        '
        'btnSelect_Path_Save
        '
        Me.btnSelect_Path_Save.Location = New System.Drawing.Point(507, 426)
        Me.btnSelect_Path_Save.Name = "btnSelect_Path_Save"
        Me.btnSelect_Path_Save.Size = New System.Drawing.Size(73, 30)
        Me.btnSelect_Path_Save.TabIndex = 9
        Me.btnSelect_Path_Save.Text = "Select"
        Me.btnSelect_Path_Save.UseVisualStyleBackColor = True
        '
        'tbPath_Save
        '
        Me.tbPath_Save.Location = New System.Drawing.Point(28, 432)
        Me.tbPath_Save.Name = "tbPath_Save"
        Me.tbPath_Save.Size = New System.Drawing.Size(462, 20)
        Me.tbPath_Save.TabIndex = 8
        '
        'chkMakeSLEntry
        '
        Me.chkMakeSLEntry.AutoSize = True
        Me.chkMakeSLEntry.Location = New System.Drawing.Point(57, 504)
        Me.chkMakeSLEntry.Name = "chkMakeSLEntry"
        Me.chkMakeSLEntry.Size = New System.Drawing.Size(156, 17)
        Me.chkMakeSLEntry.TabIndex = 12
        Me.chkMakeSLEntry.Text = "Make Scenery Library Entry"
        Me.chkMakeSLEntry.UseVisualStyleBackColor = True
        '
        'tbName_SLEntry
        '
        Me.tbName_SLEntry.Location = New System.Drawing.Point(219, 502)
        Me.tbName_SLEntry.Name = "tbName_SLEntry"
        Me.tbName_SLEntry.Size = New System.Drawing.Size(326, 20)
        Me.tbName_SLEntry.TabIndex = 11
        '
        'lblName_SLEntry
        '
        Me.lblName_SLEntry.AutoSize = True
        Me.lblName_SLEntry.Location = New System.Drawing.Point(302, 525)
        Me.lblName_SLEntry.Name = "lblName_SLEntry"
        Me.lblName_SLEntry.Size = New System.Drawing.Size(138, 13)
        Me.lblName_SLEntry.TabIndex = 13
        Me.lblName_SLEntry.Text = "Scenery Library Entry Name"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(227, 559)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(126, 30)
        Me.btnSave.TabIndex = 14
        Me.btnSave.Text = "Compile and Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblInstallFor
        '
        Me.lblInstallFor.AutoSize = True
        Me.lblInstallFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstallFor.Location = New System.Drawing.Point(179, 380)
        Me.lblInstallFor.Name = "lblInstallFor"
        Me.lblInstallFor.Size = New System.Drawing.Size(113, 13)
        Me.lblInstallFor.TabIndex = 15
        Me.lblInstallFor.Text = "Target FS Version:"
        '
        'MainMenuBar
        '
        Me.MainMenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuFP, Me.mnuAC, Me.mnuAP, Me.mnuOptions, Me.mnuHelp})
        Me.MainMenuBar.Location = New System.Drawing.Point(0, 0)
        Me.MainMenuBar.Name = "MainMenuBar"
        Me.MainMenuBar.Size = New System.Drawing.Size(597, 24)
        Me.MainMenuBar.TabIndex = 172
        Me.MainMenuBar.Text = "MenuStrip2"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_Open_Text, Me.mnuFile_Open_Traffic, Me.mnuFile_Reload, Me.mnuFile_Merge, Me.ToolStripSeparator5, Me.mnuFile_Save, Me.mnuFile_SaveAs, Me.ToolStripSeparator2, Me.mnuFile_Traffic_Validate, Me.mnuFile_Traffic_FindFS9, Me.mnuFile_Traffic_Convert, Me.mnuFile_Traffic_Restore, Me.mnuFile_Traffic_MissingACs, Me.mnuFile_Traffic_UnusedACs, Me.mnuFile_CheckVisit, Me.ToolStripSeparator4, Me.mnuFile_Traffic_WhereACUsed, Me.mnuFile_Traffic_IsACUsed, Me.ToolStripSeparator22, Me.mnuFile_Exit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(42, 20)
        Me.mnuFile.Text = "&Files"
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
        'mnuFile_Reload
        '
        Me.mnuFile_Reload.Name = "mnuFile_Reload"
        Me.mnuFile_Reload.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Reload.Text = "Reload &Previous File"
        '
        'mnuFile_Merge
        '
        Me.mnuFile_Merge.Name = "mnuFile_Merge"
        Me.mnuFile_Merge.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Merge.Text = "&Merge File (.txt, .bgl or .zip)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(289, 6)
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
        Me.mnuFile_SaveAs.Text = "Save File Set As . . . ."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(289, 6)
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
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(289, 6)
        '
        'mnuFile_Traffic_WhereACUsed
        '
        Me.mnuFile_Traffic_WhereACUsed.Name = "mnuFile_Traffic_WhereACUsed"
        Me.mnuFile_Traffic_WhereACUsed.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_WhereACUsed.Text = "Check In Which Traffic Files Aircraft Used"
        '
        'mnuFile_Traffic_IsACUsed
        '
        Me.mnuFile_Traffic_IsACUsed.Name = "mnuFile_Traffic_IsACUsed"
        Me.mnuFile_Traffic_IsACUsed.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Traffic_IsACUsed.Text = "Check If Aircraft Used in Traffic Files"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(289, 6)
        '
        'mnuFile_Exit
        '
        Me.mnuFile_Exit.Name = "mnuFile_Exit"
        Me.mnuFile_Exit.Size = New System.Drawing.Size(292, 22)
        Me.mnuFile_Exit.Text = "Exit"
        '
        'mnuFP
        '
        Me.mnuFP.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFP_EditList, Me.ToolStripSeparator8, Me.mnuFP_Validate, Me.mnuFP_Convert, Me.mnuFP_Subset, Me.ToolStripSeparator6, Me.mnuFP_ArrDep, Me.ToolStripSeparator17, Me.mnuFP_AdjustETA, Me.mnuFP_AdjustETD, Me.mnuFP_Advance, Me.mnuFP_Retard, Me.mnuFP_AdjustDays, Me.mnuFP_Normalize, Me.ToolStripSeparator21, Me.mnuFP_Sit_Minimum, Me.mnuFP_ETDPreset})
        Me.mnuFP.Name = "mnuFP"
        Me.mnuFP.Size = New System.Drawing.Size(80, 20)
        Me.mnuFP.Text = "Flight &Plans"
        '
        'mnuFP_EditList
        '
        Me.mnuFP_EditList.Name = "mnuFP_EditList"
        Me.mnuFP_EditList.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_EditList.Text = "Show &FP Editor"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(316, 6)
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
        'mnuFP_ArrDep
        '
        Me.mnuFP_ArrDep.Name = "mnuFP_ArrDep"
        Me.mnuFP_ArrDep.Size = New System.Drawing.Size(319, 22)
        Me.mnuFP_ArrDep.Text = "&Time Table"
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
        'mnuAC
        '
        Me.mnuAC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAC_EditList, Me.mnuAC_OpenEditor, Me.ToolStripSeparator1, Me.mnuAC_MissingACs, Me.mnuAC_MissingTexture, Me.mnuAC_CheckDuplicates, Me.mnuAC_Renumber, Me.mnuAC_RestoreCruise, Me.ToolStripSeparator9, Me.mnuAC_DeleteUnused})
        Me.mnuAC.Name = "mnuAC"
        Me.mnuAC.Size = New System.Drawing.Size(58, 20)
        Me.mnuAC.Text = "Air&craft"
        '
        'mnuAC_EditList
        '
        Me.mnuAC_EditList.Name = "mnuAC_EditList"
        Me.mnuAC_EditList.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_EditList.Text = "Edit Aircraft &List"
        '
        'mnuAC_OpenEditor
        '
        Me.mnuAC_OpenEditor.Name = "mnuAC_OpenEditor"
        Me.mnuAC_OpenEditor.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_OpenEditor.Text = "Open Aircraft &Editor"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(264, 6)
        '
        'mnuAC_MissingACs
        '
        Me.mnuAC_MissingACs.Name = "mnuAC_MissingACs"
        Me.mnuAC_MissingACs.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_MissingACs.Text = "List &Missing Aircraft"
        '
        'mnuAC_MissingTexture
        '
        Me.mnuAC_MissingTexture.Name = "mnuAC_MissingTexture"
        Me.mnuAC_MissingTexture.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_MissingTexture.Text = "Check for Missing Texture Folders"
        '
        'mnuAC_CheckDuplicates
        '
        Me.mnuAC_CheckDuplicates.Name = "mnuAC_CheckDuplicates"
        Me.mnuAC_CheckDuplicates.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_CheckDuplicates.Text = "Check for Duplicate Installed Aircraft"
        '
        'mnuAC_Renumber
        '
        Me.mnuAC_Renumber.Name = "mnuAC_Renumber"
        Me.mnuAC_Renumber.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_Renumber.Text = "Re-&Number Aircraft in List"
        '
        'mnuAC_RestoreCruise
        '
        Me.mnuAC_RestoreCruise.Name = "mnuAC_RestoreCruise"
        Me.mnuAC_RestoreCruise.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_RestoreCruise.Text = "Restore &Cruise Speeds for A/C in List"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(264, 6)
        '
        'mnuAC_DeleteUnused
        '
        Me.mnuAC_DeleteUnused.Name = "mnuAC_DeleteUnused"
        Me.mnuAC_DeleteUnused.Size = New System.Drawing.Size(267, 22)
        Me.mnuAC_DeleteUnused.Text = "&Delete Unused Aircraft"
        '
        'mnuAP
        '
        Me.mnuAP.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAP_GetInfo, Me.ToolStripSeparator10, Me.mnuAP_Editor, Me.ToolStripSeparator12, Me.mnuAP_GetAirports, Me.ToolStripSeparator16})
        Me.mnuAP.Name = "mnuAP"
        Me.mnuAP.Size = New System.Drawing.Size(61, 20)
        Me.mnuAP.Text = "Air&ports"
        '
        'mnuAP_GetInfo
        '
        Me.mnuAP_GetInfo.Name = "mnuAP_GetInfo"
        Me.mnuAP_GetInfo.Size = New System.Drawing.Size(198, 22)
        Me.mnuAP_GetInfo.Text = "&Get Airport Information"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(195, 6)
        '
        'mnuAP_Editor
        '
        Me.mnuAP_Editor.Name = "mnuAP_Editor"
        Me.mnuAP_Editor.Size = New System.Drawing.Size(198, 22)
        Me.mnuAP_Editor.Text = "&Edit/Add Airport"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(195, 6)
        '
        'mnuAP_GetAirports
        '
        Me.mnuAP_GetAirports.Name = "mnuAP_GetAirports"
        Me.mnuAP_GetAirports.Size = New System.Drawing.Size(198, 22)
        Me.mnuAP_GetAirports.Text = "&Find/Collect Airports"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(195, 6)
        '
        'mnuOptions
        '
        Me.mnuOptions.CheckOnClick = True
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions_OpenFPEditor, Me.ToolStripSeparator7, Me.mnuOptions_Reload, Me.mnuOptions_Updates, Me.ToolStripSeparator13, Me.mnuOptions_ShowMissingACs, Me.ToolStripSeparator15, Me.mnuOptions_IDNonStockAPs, Me.ToolStripSeparator14, Me.mnuOptions_CompileRaw, Me.mnuOptions_Backup, Me.mnuOptions_SuppressWarnings, Me.mnuOptions_AllDrives})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(61, 20)
        Me.mnuOptions.Text = "&Options"
        '
        'mnuOptions_OpenFPEditor
        '
        Me.mnuOptions_OpenFPEditor.CheckOnClick = True
        Me.mnuOptions_OpenFPEditor.Name = "mnuOptions_OpenFPEditor"
        Me.mnuOptions_OpenFPEditor.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_OpenFPEditor.Text = "Open FP &Editor on Startup"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(281, 6)
        '
        'mnuOptions_Reload
        '
        Me.mnuOptions_Reload.CheckOnClick = True
        Me.mnuOptions_Reload.Name = "mnuOptions_Reload"
        Me.mnuOptions_Reload.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_Reload.Text = "&Reload Last File on Start-up"
        '
        'mnuOptions_Updates
        '
        Me.mnuOptions_Updates.CheckOnClick = True
        Me.mnuOptions_Updates.Name = "mnuOptions_Updates"
        Me.mnuOptions_Updates.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_Updates.Text = "Check for &Updates At Startup"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(281, 6)
        '
        'mnuOptions_ShowMissingACs
        '
        Me.mnuOptions_ShowMissingACs.CheckOnClick = True
        Me.mnuOptions_ShowMissingACs.Name = "mnuOptions_ShowMissingACs"
        Me.mnuOptions_ShowMissingACs.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_ShowMissingACs.Text = "Highlight Missing ACs"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(281, 6)
        '
        'mnuOptions_IDNonStockAPs
        '
        Me.mnuOptions_IDNonStockAPs.CheckOnClick = True
        Me.mnuOptions_IDNonStockAPs.Name = "mnuOptions_IDNonStockAPs"
        Me.mnuOptions_IDNonStockAPs.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_IDNonStockAPs.Text = "Identify Non-Stock &Airports on Compile"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(281, 6)
        '
        'mnuOptions_CompileRaw
        '
        Me.mnuOptions_CompileRaw.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuOptions_CompileRaw.CheckOnClick = True
        Me.mnuOptions_CompileRaw.Name = "mnuOptions_CompileRaw"
        Me.mnuOptions_CompileRaw.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_CompileRaw.Text = "&Compile In ""Raw"" Mode"
        '
        'mnuOptions_Backup
        '
        Me.mnuOptions_Backup.CheckOnClick = True
        Me.mnuOptions_Backup.Name = "mnuOptions_Backup"
        Me.mnuOptions_Backup.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_Backup.Text = "Make &Backup Files"
        '
        'mnuOptions_SuppressWarnings
        '
        Me.mnuOptions_SuppressWarnings.CheckOnClick = True
        Me.mnuOptions_SuppressWarnings.Name = "mnuOptions_SuppressWarnings"
        Me.mnuOptions_SuppressWarnings.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_SuppressWarnings.Text = "Suppress &Warnings"
        '
        'mnuOptions_AllDrives
        '
        Me.mnuOptions_AllDrives.CheckOnClick = True
        Me.mnuOptions_AllDrives.Name = "mnuOptions_AllDrives"
        Me.mnuOptions_AllDrives.Size = New System.Drawing.Size(284, 22)
        Me.mnuOptions_AllDrives.Text = "Access All &Drives"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_Installer, Me.mnuHelp_UserManual, Me.ToolStripSeparator11, Me.mnuHelp_About, Me.ToolStripSeparator3, Me.mnuHelp_CheckUpdate})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelp_Installer
        '
        Me.mnuHelp_Installer.Name = "mnuHelp_Installer"
        Me.mnuHelp_Installer.Size = New System.Drawing.Size(166, 22)
        Me.mnuHelp_Installer.Text = "Installer Manual"
        '
        'mnuHelp_UserManual
        '
        Me.mnuHelp_UserManual.Name = "mnuHelp_UserManual"
        Me.mnuHelp_UserManual.Size = New System.Drawing.Size(166, 22)
        Me.mnuHelp_UserManual.Text = "User &Manual"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(163, 6)
        '
        'mnuHelp_About
        '
        Me.mnuHelp_About.Name = "mnuHelp_About"
        Me.mnuHelp_About.Size = New System.Drawing.Size(166, 22)
        Me.mnuHelp_About.Text = "&About"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(163, 6)
        '
        'mnuHelp_CheckUpdate
        '
        Me.mnuHelp_CheckUpdate.Name = "mnuHelp_CheckUpdate"
        Me.mnuHelp_CheckUpdate.Size = New System.Drawing.Size(166, 22)
        Me.mnuHelp_CheckUpdate.Text = "Check for &Update"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(197, 240)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 13)
        Me.Label1.TabIndex = 173
        Me.Label1.Text = "Flight Plan Data Source"
        '
        'lblTrafficFile
        '
        Me.lblTrafficFile.AutoSize = True
        Me.lblTrafficFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrafficFile.Location = New System.Drawing.Point(258, 416)
        Me.lblTrafficFile.Name = "lblTrafficFile"
        Me.lblTrafficFile.Size = New System.Drawing.Size(68, 13)
        Me.lblTrafficFile.TabIndex = 174
        Me.lblTrafficFile.Text = "Traffic File"
        '
        'lblSceneryLibrary
        '
        Me.lblSceneryLibrary.AutoSize = True
        Me.lblSceneryLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSceneryLibrary.Location = New System.Drawing.Point(251, 475)
        Me.lblSceneryLibrary.Name = "lblSceneryLibrary"
        Me.lblSceneryLibrary.Size = New System.Drawing.Size(95, 13)
        Me.lblSceneryLibrary.TabIndex = 175
        Me.lblSceneryLibrary.Text = "Scenery Library"
        '
        'lblAirline
        '
        Me.lblAirline.AutoSize = True
        Me.lblAirline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAirline.Location = New System.Drawing.Point(20, 94)
        Me.lblAirline.Name = "lblAirline"
        Me.lblAirline.Size = New System.Drawing.Size(46, 13)
        Me.lblAirline.TabIndex = 176
        Me.lblAirline.Text = "Airline:"
        '
        'lblCallsign
        '
        Me.lblCallsign.AutoSize = True
        Me.lblCallsign.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCallsign.Location = New System.Drawing.Point(20, 116)
        Me.lblCallsign.Name = "lblCallsign"
        Me.lblCallsign.Size = New System.Drawing.Size(55, 13)
        Me.lblCallsign.TabIndex = 177
        Me.lblCallsign.Text = "Callsign:"
        '
        'lblSeason
        '
        Me.lblSeason.AutoSize = True
        Me.lblSeason.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeason.Location = New System.Drawing.Point(20, 139)
        Me.lblSeason.Name = "lblSeason"
        Me.lblSeason.Size = New System.Drawing.Size(95, 13)
        Me.lblSeason.TabIndex = 178
        Me.lblSeason.Text = "Period/Season:"
        '
        'pbLogo
        '
        Me.pbLogo.Location = New System.Drawing.Point(22, 31)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(165, 55)
        Me.pbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbLogo.TabIndex = 179
        Me.pbLogo.TabStop = False
        Me.pbLogo.WaitOnLoad = True
        '
        'lblNumLegs
        '
        Me.lblNumLegs.AutoSize = True
        Me.lblNumLegs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumLegs.Location = New System.Drawing.Point(125, 162)
        Me.lblNumLegs.Name = "lblNumLegs"
        Me.lblNumLegs.Size = New System.Drawing.Size(38, 13)
        Me.lblNumLegs.TabIndex = 180
        Me.lblNumLegs.Text = "Legs:"
        '
        'lblNumFPs
        '
        Me.lblNumFPs.AutoSize = True
        Me.lblNumFPs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumFPs.Location = New System.Drawing.Point(20, 162)
        Me.lblNumFPs.Name = "lblNumFPs"
        Me.lblNumFPs.Size = New System.Drawing.Size(77, 13)
        Me.lblNumFPs.TabIndex = 181
        Me.lblNumFPs.Text = "Flight Plans:"
        '
        'lbAC
        '
        Me.lbAC.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbAC.FormattingEnabled = True
        Me.lbAC.Location = New System.Drawing.Point(216, 31)
        Me.lbAC.Name = "lbAC"
        Me.lbAC.Size = New System.Drawing.Size(358, 121)
        Me.lbAC.TabIndex = 184
        '
        'cmnuAC
        '
        Me.cmnuAC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuAC_Show, Me.cmnuAC_Modify, Me.cmnuAC_Download, Me.cmnuAC_Install, Me.cmnuAC_Assign, Me.cmnuAC_Substitute, Me.cmnuAC_Delete, Me.cmnuAC_Replace})
        Me.cmnuAC.Name = "ContextMenu_lbAC"
        Me.cmnuAC.Size = New System.Drawing.Size(151, 180)
        '
        'cmnuAC_Show
        '
        Me.cmnuAC_Show.Name = "cmnuAC_Show"
        Me.cmnuAC_Show.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Show.Text = "&View A/C Data"
        '
        'cmnuAC_Modify
        '
        Me.cmnuAC_Modify.Name = "cmnuAC_Modify"
        Me.cmnuAC_Modify.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Modify.Text = "&Modify"
        '
        'cmnuAC_Download
        '
        Me.cmnuAC_Download.Name = "cmnuAC_Download"
        Me.cmnuAC_Download.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Download.Text = "Down&load"
        '
        'cmnuAC_Install
        '
        Me.cmnuAC_Install.Name = "cmnuAC_Install"
        Me.cmnuAC_Install.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Install.Text = "&Install"
        '
        'cmnuAC_Assign
        '
        Me.cmnuAC_Assign.Name = "cmnuAC_Assign"
        Me.cmnuAC_Assign.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Assign.Text = "&Assign"
        '
        'cmnuAC_Substitute
        '
        Me.cmnuAC_Substitute.Name = "cmnuAC_Substitute"
        Me.cmnuAC_Substitute.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Substitute.Text = "&Substitute"
        '
        'cmnuAC_Delete
        '
        Me.cmnuAC_Delete.Name = "cmnuAC_Delete"
        Me.cmnuAC_Delete.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Delete.Text = "&Delete"
        '
        'cmnuAC_Replace
        '
        Me.cmnuAC_Replace.Name = "cmnuAC_Replace"
        Me.cmnuAC_Replace.Size = New System.Drawing.Size(150, 22)
        Me.cmnuAC_Replace.Text = "&Replace"
        '
        'btnRepaints
        '
        Me.btnRepaints.Location = New System.Drawing.Point(261, 187)
        Me.btnRepaints.Name = "btnRepaints"
        Me.btnRepaints.Size = New System.Drawing.Size(271, 30)
        Me.btnRepaints.TabIndex = 185
        Me.btnRepaints.Text = "Download/Install/Substitute Individual Repaints"
        Me.btnRepaints.UseVisualStyleBackColor = True
        '
        'gbTarget
        '
        Me.gbTarget.Controls.Add(Me.rbFSX)
        Me.gbTarget.Controls.Add(Me.rbFS9)
        Me.gbTarget.Location = New System.Drawing.Point(298, 367)
        Me.gbTarget.Name = "gbTarget"
        Me.gbTarget.Size = New System.Drawing.Size(115, 33)
        Me.gbTarget.TabIndex = 304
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
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(295, 162)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 305
        Me.Label16.Text = "Sequence by"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbRefNo)
        Me.GroupBox5.Controls.Add(Me.rbTitle)
        Me.GroupBox5.Location = New System.Drawing.Point(368, 150)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(122, 31)
        Me.GroupBox5.TabIndex = 306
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
        'btnSpecialLivery
        '
        Me.btnSpecialLivery.Location = New System.Drawing.Point(43, 319)
        Me.btnSpecialLivery.Name = "btnSpecialLivery"
        Me.btnSpecialLivery.Size = New System.Drawing.Size(144, 30)
        Me.btnSpecialLivery.TabIndex = 308
        Me.btnSpecialLivery.Text = "Add Special Liveries"
        Me.btnSpecialLivery.UseVisualStyleBackColor = True
        '
        'chkRenumber
        '
        Me.chkRenumber.AutoSize = True
        Me.chkRenumber.Location = New System.Drawing.Point(67, 282)
        Me.chkRenumber.Name = "chkRenumber"
        Me.chkRenumber.Size = New System.Drawing.Size(146, 17)
        Me.chkRenumber.TabIndex = 309
        Me.chkRenumber.Text = "Renumber Aircraft From 1"
        Me.chkRenumber.UseVisualStyleBackColor = True
        '
        'btnSingleLivery
        '
        Me.btnSingleLivery.Location = New System.Drawing.Point(233, 319)
        Me.btnSingleLivery.Name = "btnSingleLivery"
        Me.btnSingleLivery.Size = New System.Drawing.Size(132, 30)
        Me.btnSingleLivery.TabIndex = 310
        Me.btnSingleLivery.Text = "Add Single Livery"
        Me.btnSingleLivery.UseVisualStyleBackColor = True
        '
        'btnInstallArchive
        '
        Me.btnInstallArchive.Location = New System.Drawing.Point(413, 319)
        Me.btnInstallArchive.Name = "btnInstallArchive"
        Me.btnInstallArchive.Size = New System.Drawing.Size(132, 30)
        Me.btnInstallArchive.TabIndex = 312
        Me.btnInstallArchive.Text = "Install Archive"
        Me.btnInstallArchive.UseVisualStyleBackColor = True
        '
        'chkUseACCfgCruiseSpeed
        '
        Me.chkUseACCfgCruiseSpeed.AutoSize = True
        Me.chkUseACCfgCruiseSpeed.Location = New System.Drawing.Point(267, 282)
        Me.chkUseACCfgCruiseSpeed.Name = "chkUseACCfgCruiseSpeed"
        Me.chkUseACCfgCruiseSpeed.Size = New System.Drawing.Size(193, 17)
        Me.chkUseACCfgCruiseSpeed.TabIndex = 313
        Me.chkUseACCfgCruiseSpeed.Text = "Use Cruise Speeds from Aircraft.cfg"
        Me.chkUseACCfgCruiseSpeed.UseVisualStyleBackColor = True
        '
        'tbCheckVisit
        '
        Me.tbCheckVisit.Name = "tbCheckVisit"
        Me.tbCheckVisit.Size = New System.Drawing.Size(100, 23)
        '
        'Main_Panel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(597, 600)
        Me.Controls.Add(Me.chkUseACCfgCruiseSpeed)
        Me.Controls.Add(Me.lbAC)
        Me.Controls.Add(Me.btnInstallArchive)
        Me.Controls.Add(Me.lblNumFPs)
        Me.Controls.Add(Me.chkRenumber)
        Me.Controls.Add(Me.btnSingleLivery)
        Me.Controls.Add(Me.gbTarget)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.btnSpecialLivery)
        Me.Controls.Add(Me.pbLogo)
        Me.Controls.Add(Me.btnRepaints)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.MainMenuBar)
        Me.Controls.Add(Me.lblNumLegs)
        Me.Controls.Add(Me.lblSeason)
        Me.Controls.Add(Me.lblAirline)
        Me.Controls.Add(Me.lblCallsign)
        Me.Controls.Add(Me.btnSelect_Path_Source)
        Me.Controls.Add(Me.tbPath_Source)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSelect_Path_Save)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.chkMakeSLEntry)
        Me.Controls.Add(Me.lblTrafficFile)
        Me.Controls.Add(Me.tbName_SLEntry)
        Me.Controls.Add(Me.lblSceneryLibrary)
        Me.Controls.Add(Me.lblInstallFor)
        Me.Controls.Add(Me.tbPath_Save)
        Me.Controls.Add(Me.lblName_SLEntry)
        Me.Name = "Main_Panel"
        Me.Text = "AI Flight Plan Installer"
        Me.MainMenuBar.ResumeLayout(False)
        Me.MainMenuBar.PerformLayout()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuAC.ResumeLayout(False)
        Me.gbTarget.ResumeLayout(False)
        Me.gbTarget.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
