' Starts and shuts down the main panel of the flight planner. At load it checks for the required
' support files and creates the working folders. It then copies the base airport and timezone
' data, reads AIFP.ini into shared settings and finds the FS9 and FSX install folders. A 100 ms
' timer, started last in the load handler, waits until the activation handler sets
' bMainPanelActivated, then does the one-time startup actions. The closing handler writes the
' settings back through SaveIniFile, so each key read at load has a matching line written there.
Option Explicit On
Option Strict On

Partial Friend Class Main_Panel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form loads. If any critical file is missing, it shows a message, closes
    ''' the form and returns before any folder or setting is touched.
    ''' </summary>
    Private Sub Main_Panel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim listVar As New List(Of String)
        Dim c As System.IO.StreamReader = Nothing
        Dim listZones As New List(Of String)
        Dim s As String

        Dim sHold As String

        ' Owner-drawn fixed-height items are needed because the aircraft list paints its own rows.
        lbAC.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        lbAC.ContextMenuStrip = cmnuAC

        bSLEntryEnabled = False

        ' The startup flag stays True until StartByTimer finishes the deferred startup work.
        Common.bStartup = True
        s = Application.StartupPath & "\airlinelogo.gif"
        ' Removes any logo left from the last session, so Form_Header falls back to AIFP.gif until
        ' a new logo is saved.
        DeleteFile(s)

        'Capture the current Right and Left Edges of the lbAC listbox
        lbAC_RightEdge = lbAC.Location.X + lbAC.Width
        ' The right edge is captured before Form_Header moves the left edge, so widening the
        ' header labels shrinks the list rather than pushing it past the form.
        lbAC_LeftEdge = lbAC.Location.X

        lbAC.BringToFront()
        rbRefNo.Checked = True
        Me.Text = "AI Flight Planner - Version 2.1.21"

        '   Check critical files
        s = Application.StartupPath & "\AirportList_Base.dat"
        ' Every file must exist to reach ClearToProceed. The first missing file falls through to
        ' the shared error message below.
        If FileExists(s, False) Then
            s = Application.StartupPath & "\Timezone_Base.dat"
            If FileExists(s, False) Then
                s = Application.StartupPath & "\Timezones.txt"
                If FileExists(s, False) Then
                    s = Application.StartupPath & "\ICAO-IATA.dat"
                    If FileExists(s, False) Then
                        s = Application.StartupPath & "\FS9Del_AIFP.txt"
                        If FileExists(s, False) Then
                            s = Application.StartupPath & "\FS9Chg_AIFP.txt"
                            If FileExists(s, False) Then
                                s = Application.StartupPath & "\AI Flight Planner.htm"
                                If FileExists(s, False) Then GoTo ClearToProceed
                            End If
                        End If
                    End If
                End If
            End If
        End If
        MsgBox("One or more of the following files:" & vbCrLf & vbTab & "AI Flight Planner.htm" & vbCrLf & vbTab & "AirportList_Base.dat" & vbCrLf & vbTab & "FS9Chg_AIFP.txt" & vbCrLf & vbTab & "FS9Del_AIFP.txt" & vbCrLf & vbTab & "ICAO-IATA.dat" & vbCrLf & vbTab & "Timezone_Base.dat" & vbCrLf & vbTab & "Timezones.txt" & vbCrLf & "are missing.  AI Flight Planner cannot run without them.")
        Me.Close()
        Exit Sub

ClearToProceed:

        '   Check necessary subfolders
        s = Application.StartupPath & "\Work"
        If Not FolderExists(s, False) Then
            My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Work")
        End If
        s = Application.StartupPath & "\Unzip"
        If Not FolderExists(s, False) Then
            My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Unzip")
        End If
        s = Application.StartupPath & "\Repaints"
        If Not FolderExists(s, False) Then
            My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Repaints")
        End If

        '   Check support data subfolders
        s = Application.StartupPath & "\AirportList.dat"
        ' Working copies are made only when absent, so the editable AirportList.dat and
        ' Timezone.dat are never overwritten by the base files.
        If Not FileExists(s, False) Then
            My.Computer.FileSystem.CopyFile(Application.StartupPath & "\AirportList_Base.dat", Application.StartupPath & "\AirportList.dat")
        End If
        s = Application.StartupPath & "\Timezone.dat"
        If Not FileExists(s, False) Then
            My.Computer.FileSystem.CopyFile(Application.StartupPath & "\Timezone_Base.dat", Application.StartupPath & "\Timezone.dat")
        End If
        s = Application.StartupPath & "\FlightPlans"
        If Not FolderExists(s, False) Then
            My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\FlightPlans")
        End If
        s = Application.StartupPath & "\TrafficFiles"
        If Not FolderExists(s, False) Then
            My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\TrafficFiles")
        End If

        '   Read auxilliary files
        If ReadTextFile_List(Application.StartupPath & "\Timezones.txt", listZones) > 0 Then
            For Each s In listZones
                Common.listTimeZones.Add(s)
            Next
        End If

        ' This default is used when there is no AIFP.ini. When the file exists, the Last Version
        ' Run key below replaces it, even with an empty string.
        sLastVersionRun = "2.1.21"

        '   Load Params
        If ReadTextFile_List(Application.StartupPath & "\AIFP.ini", listVar) > 0 Then

            ' Each setting is looked up by GetIniVar, which returns an empty string for a missing
            ' key. Boolean settings compared with "True" therefore default to False when absent.
            sBaseFolder_FS9 = GetIniVar(INI_BASE_FOLDER_FS9, listVar)
            sBaseFolder_FSX = GetIniVar(INI_BASE_FOLDER_FSX, listVar)
            sTargetFSVer = GetIniVar(INI_TARGET_FSVERSION, listVar)
            If sTargetFSVer.Equals("FS9", StringComparison.OrdinalIgnoreCase) Then
                rbFSX.Checked = True
                fTargetFSVer = 0
            ElseIf sTargetFSVer.Equals("FSX", StringComparison.OrdinalIgnoreCase) Then
                rbFS9.Checked = True
                fTargetFSVer = 1
            Else
                ' An unrecognised or empty target version leaves fTargetFSVer at -1, so
                ' Form_Activated checks neither FS radio button.
                fTargetFSVer = -1
                bTargetFSVerInstalled = False
            End If

            sTimeZone = GetIniVar(INI_TIME_ZONE, listVar)
            bAccessAllDrives = CBool(GetIniVar(INI_ACCESS_ALL_DRIVES, listVar).Equals("True", StringComparison.OrdinalIgnoreCase))
            ActivityLevel.nMode = MakeInt(GetIniVar(INI_ACTIVITY_LEVEL_DISTRIBUTION_MODE, listVar), "AIFP.ini file Activity-level Distribution Mode")
            bConsolidate = GetIniVar(INI_CONSOLIDATE_WEEKLY_FPS, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bIDNonStockAPs = GetIniVar(INI_IDENTIFY_NON_STOCK_APS, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            sLastACDir = GetIniVar(INI_LAST_AC_DIR, listVar)
            sLastAIFolder = GetIniVar(INI_LAST_AI_FOLDER, listVar)
            sLastAirportEdit_FSVer = GetIniVar(INI_LAST_AIRPORT_EDIT_FS_VERSION, listVar)
            fLastCompile_FSVer = MakeInt(GetIniVar(INI_LAST_COMPILE_FS_VERSION, listVar), "AIFP.ini file Last Compile FS Version")
            sLastCompile_Dir = GetIniVar(INI_LAST_COMPILE_TO_FOLDER, listVar)

            'Backward compatibility with prior versions
            If sLastCompile_Dir <> "" Then
                sLastCompile_Dir = sLastCompile_Dir
                sLastCompile_Dir = sLastCompile_Dir
            Else 'sLastCompile_Dir = ""
                sLastCompile_Dir_FS9 = GetIniVar(INI_LAST_COMPILE_TO_FOLDER_FS9, listVar)
                sLastCompile_Dir_FSX = GetIniVar(INI_LAST_COMPILE_TO_FOLDER_FSX, listVar)
            End If
            sLastCompile_Dir = GetIniVar(INI_LAST_COMPILE_TO_FOLDER, listVar)
            sLastCompile_Dir = GetIniVar(INI_LAST_COMPILE_TO_FOLDER, listVar)
            sLastFileLoaded = GetIniVar(INI_LAST_FILE_LOADED, listVar)
            sLastFileLoaded_Dir = GetFileFolder(sLastFileLoaded)
            sLastTextFile = GetIniVar(INI_LAST_TEXT_FILE, listVar)
            sLastTextFile_Dir = GetFileFolder(sLastTextFile)
            sCurrentFPFile = sLastTextFile
            sCurrentFPFile_TitleBar = GetIniVar(INI_LAST_TEXT_FILE_TITLEBAR, listVar)
            sLastTrafficFile = GetIniVar(INI_LAST_TRAFFIC_FILE, listVar)
            sLastTrafficFile_Dir = GetFileFolder(sLastTrafficFile)
            sLastChecked_Message = GetIniVar(INI_LAST_MESSAGE_CHECKED, listVar)
            sLastVersionRun = GetIniVar(INI_LAST_AIFP_VERSION_RUN, listVar)
            sLastZipFile = GetIniVar(INI_LAST_ZIP_FILE, listVar)
            sLastZipFile_Dir = GetFileFolder(sLastZipFile)

            bNoUpdateOnStartup = GetIniVar(INI_NO_AUTOMATIC_UPDATES, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            sUpdateServer = GetIniVar(INI_UPDATE_SERVER, listVar)
            ' Backups are on only when "No Backups" reads "False". A missing key turns them off,
            ' and SaveIniFile writes the inverse back.
            bBackupFiles = GetIniVar(INI_NO_BACKUPS, listVar).Equals("False", StringComparison.OrdinalIgnoreCase)

            bSuppressWarnings = GetIniVar(INI_NO_WARNINGS, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bReloadOnStartup = GetIniVar(INI_RELOAD_ON_STARTUP, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bUseIATA = GetIniVar(INI_USE_IATA_CODES, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bUseLocalTime = GetIniVar(INI_USE_LOCAL_TIME, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bUseSummerTime = GetIniVar(INI_USE_SUMMER_TIME, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bOpenEditorOnStartup = GetIniVar(INI_OPEN_FP_EDITOR, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bShowMissingACs = GetIniVar(INI_SHOW_MISSING_AC, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            CompileDialog.bLastCompile_Suffix = GetIniVar(INI_LAST_COMPILE_SUFFIX, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)

            sFolder_Repaints = GetIniVar(INI_DEFAULT_REPAINT_FOLDER, listVar)
            sPath_FS9_Cfg = GetIniVar(INI_PATH_FS9_CFG, listVar)
            sPath_FSX_Cfg = GetIniVar(INI_PATH_FSX_CFG, listVar)

            bAlwaysRenumberACs = GetIniVar(INI_RENUMBER_AC_FROM_1, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            CompileDialog.bUseStructuredFN = GetIniVar(INI_USE_STRUCTURED_FILENAME, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            CompileDialog.sStructuredFNKey = GetIniVar(INI_STRUCTURED_FILENAME_KEY, listVar)
            sLastSimObjectsFolder = GetIniVar(INI_LAST_SIMOBJECTS_FOLDER, listVar)

            bUseACCfgCruiseSpeed = GetIniVar(INI_USE_AC_CRUISE_SPEED, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)

            ' Tooltips stay on unless the ini says "True" for the no-tooltips key, so a missing
            ' key keeps them on.
            bToolTips = Not GetIniVar(INI_NO_TOOLTIPS, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)

            CompileDialog.bResequence = GetIniVar(INI_RESEQUENCE_FPS, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bShowAP_Name = GetIniVar(INI_SHOW_AIRPORT_NAME, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bShowAP_City = GetIniVar(INI_SHOW_AIRPORT_CITY, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bShowAP_UTCOffset = GetIniVar(INI_SHOW_AIRPORT_UTCOFFSET, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)
            bSaveAllTextures = GetIniVar(INI_SAVE_ALL_TEXTURES, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)

            bUse32bitTextures = GetIniVar(INI_USE_32BIT_TEXTURES, listVar).Equals("True", StringComparison.OrdinalIgnoreCase)

            chkRenumber.Checked = bAlwaysRenumberACs
            chkUseACCfgCruiseSpeed.Checked = bUseACCfgCruiseSpeed

            sHold = GetIniVar(INI_MINIMUM_SITTIME, listVar)
            ' An empty value keeps whatever nSit_Minimum already held instead of forcing zero.
            If sHold <> "" Then
                nSit_Minimum = MakeInt(sHold, "AIFP.ini file Minimum Sit-time")
            End If
            ' The sign of nSit_Minimum carries the enabled state: a positive value checks the menu
            ' item, and the text box shows the magnitude. For example, -30 leaves the item
            ' unchecked and shows "30".
            mnuFP_Sit_Minimum.Checked = nSit_Minimum > 0
            tbSit_Minimum.Text = Math.Abs(nSit_Minimum).ToString

            sHold = GetIniVar(INI_ETD_PRESET_INTERVAL, listVar)
            If sHold <> "" Then
                nETDPreset = MakeInt(sHold, "AIFP.ini file ETD Preset Interval")
            End If
            ' The ETD preset uses the same sign convention as the minimum sit time.
            mnuFP_ETDPreset.Checked = nETDPreset > 0
            tbETDPreset.Text = Math.Abs(nETDPreset).ToString

        Else
            ' No AIFP.ini, or an empty one, means no target version is known.
            fTargetFSVer = -1
        End If

        If Not listAirport.GetAirportList() Then Me.Close()

        '   Determine if MainPanel should open immediately or the FP Editor should be opened
        If Not bOpenEditorOnStartup Then
            Me.Visible = True
        End If

        '   Get Airportlist and Timezones
        listAirport.MakeAirportIndicesLists()
        ' Unlike Timezones.txt, this file is read into listUTCOffsets and then put in AsciiCompare
        ' order.
        ReadTextFile_List(Application.StartupPath & "\Timezone.dat", listUTCOffsets)
        listUTCOffsets.Sort(New AsciiCompare)

        'Find FS9 & FSX folders
        If sBaseFolder_FS9 <> "" Then
            s = sBaseFolder_FS9 & "\FS9.exe"
            If FileExists(s, False) Then
                sPath_FS9 = sBaseFolder_FS9
                GoTo FSX_Exists
            End If
        End If

        ' If the registry path also lacks FS9.exe, sPath_FS9 is cleared, but sBaseFolder_FS9 keeps
        ' its ini value.
        sPath_FS9 = GetRegItem("9.0", "EXE Path", True)
        s = sPath_FS9 & "\FS9.exe"
        If FileExists(s, False) Then
            sBaseFolder_FS9 = sPath_FS9
        Else
            sPath_FS9 = ""
        End If

FSX_Exists:

        ' FSX is found the same way as FS9: the ini folder if FSX.exe is there, otherwise the
        ' registry setup path.
        If sBaseFolder_FSX <> "" Then
            s = sBaseFolder_FSX & "\FSX.exe"
            If FileExists(s, False) Then
                sPath_FSX = sBaseFolder_FSX
                GoTo Installation_Checked
            End If
        End If

        sPath_FSX = GetRegItem("10.0", "SetupPath", True)
        s = sPath_FSX & "\FSX.exe"
        If FileExists(s, False) Then
            sBaseFolder_FSX = sPath_FSX
        Else
            sPath_FSX = ""
        End If
Installation_Checked:

        ' Users whose last run was a 1.6 release are switched to open the flight plan editor at
        ' startup.
        If (sLastVersionRun.StartsWith("1.6")) Then
            bOpenEditorOnStartup = True
            MsgBox("AIFP2 start-up parameters have been adjusted to open the familiar flight plan editor.  To display the new Main Panel, select Show Main Panel under the Options menu.  If you wish to start in future with the Main Panel, also check Open Main Panel on Startup")
        End If

        ' The handler is attached here, so deferred startup begins only after the load handler has
        ' fully finished.
        AddHandler tmrStartUp.Tick, AddressOf StartByTimer
        tmrStartUp.Interval = 100
        tmrStartUp.Start()

    End Sub

    ''' <summary>
    ''' Fires every 100 ms. It does nothing until Form_Activated has set bMainPanelActivated, then
    ''' stops the timer, so its body runs at most once per start.
    ''' </summary>
    Private Sub StartByTimer(ByVal sender As Object, ByVal e As System.EventArgs)

        If bMainPanelActivated Then
            tmrStartUp.Stop()

            '   Determine if MainPanel should open immediately or the FP Editor should be opened
            If bOpenEditorOnStartup Then
                ' The panel is hidden before the editor opens, so only the editor shows at
                ' startup.
                Me.Visible = False
                Call FPEditor.Open(-1)
            End If

            If bReloadOnStartup Then
                ' Setting the source box to the last loaded file is how a reload at startup is
                ' requested.
                tbPath_Source.Text = sLastFileLoaded
            End If
            ' Pending UI messages are processed before the update check starts.
            Application.DoEvents()
            If Not bNoUpdateOnStartup Then CheckForUpdate.Start(False)

            bStartup = False

        End If

    End Sub

    ''' <summary>
    ''' Returns the value of the first entry whose key matches sField, ignoring case, or "" when
    ''' none does. After the key, the rest of the entry must begin with "=" once trimmed, so a
    ''' longer key sharing the prefix is skipped. For example, "Time Zone = EST" with sField "Time
    ''' Zone" gives "= EST" after the key, and the method returns "EST".
    ''' </summary>
    Friend Function GetIniVar(ByVal sField As String, ByRef listVar As List(Of String)) As String

        Dim nIndex As Integer
        Dim sEntry As String
        Dim sHold As String

        For nIndex = 0 To listVar.Count - 1
            sEntry = listVar.Item(nIndex)
            If sEntry.StartsWith(sField, StringComparison.OrdinalIgnoreCase) Then
                sHold = sEntry.Substring(sField.Length).Trim
                If sHold(0) = "=" Then
                    ' The value is everything after the entry's first "=", trimmed of spaces.
                    Return sEntry.Substring(sEntry.IndexOf("=") + 1).Trim
                End If
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Writes every setting as "Key=Value" lines to AIFP.ini, replacing its contents. Keys must
    ''' match what the load handler asks GetIniVar for, or the value is lost on the next start.
    ''' </summary>
    Private Sub SaveIniFile()
        '   Write parameter info to external file
        Dim listVar As New List(Of String)

        listVar.Add("Time Zone=" & sTimeZone)
        listVar.Add("Reload on Startup=" & bReloadOnStartup.ToString)
        listVar.Add("Last Traffic File=" & sLastTrafficFile)
        listVar.Add("Last Zip File=" & sLastZipFile)
        listVar.Add("Last Text File=" & sLastTextFile)
        listVar.Add("Last FP File - TitleBar=" & sCurrentFPFile_TitleBar)
        listVar.Add("Last AC Dir=" & sLastACDir)
        listVar.Add("Last AI Folder=" & sLastAIFolder)
        listVar.Add("Last Airport Edit FS Version=" & sLastAirportEdit_FSVer)
        listVar.Add("Last File Loaded=" & sLastFileLoaded)
        listVar.Add("FS9 Base Folder=" & sBaseFolder_FS9)
        listVar.Add("FSX Base Folder=" & sBaseFolder_FSX)
        listVar.Add("Target FSVer=" & sTargetFSVer)
        ' Stored inverted, matching the load handler's test for "No Backups" equal to "False".
        listVar.Add("No Backups=" & (Not bBackupFiles).ToString)
        listVar.Add("Suppress Warnings=" & bSuppressWarnings.ToString)
        listVar.Add("Identify Non-Stock APs=" & bIDNonStockAPs.ToString)
        listVar.Add("Access All Drives=" & bAccessAllDrives.ToString)
        listVar.Add("No Automatic Updates=" & bNoUpdateOnStartup.ToString)
        listVar.Add("Update Server=" & sUpdateServer)
        listVar.Add("Last_Message_Checked=" & sLastChecked_Message)
        listVar.Add("Last Compile FS Version=" & fLastCompile_FSVer.ToString)
        listVar.Add("Last Compile To Folder_FS9=" & sLastCompile_Dir_FS9)
        listVar.Add("Last Compile To Folder_FSX=" & sLastCompile_Dir_FSX)
        listVar.Add("Use Local Time=" & bUseLocalTime.ToString)
        listVar.Add("Use Summer Time=" & bUseSummerTime.ToString)
        listVar.Add("Use IATA Codes=" & bUseIATA.ToString)
        listVar.Add("Activity-level Distribution Mode=" & ActivityLevel.nMode.ToString)
        listVar.Add("Minimum Sit-time=" & nSit_Minimum.ToString)
        listVar.Add("ETD Preset Interval=" & nETDPreset.ToString)
        ' The current version is written as a literal, so the next start sees it as the last
        ' version run.
        listVar.Add("Last Version Run=2.1.21")
        listVar.Add("Open FP Editor on Startup=" & bOpenEditorOnStartup)
        listVar.Add("No-Show Missing ACs=" & bShowMissingACs)
        listVar.Add("Consolidate Weekly FPs=" & bConsolidate.ToString)
        listVar.Add("Reload on Startup=" & bReloadOnStartup.ToString)
        listVar.Add("Last Compile Suffix Checked=" & CompileDialog.bLastCompile_Suffix.ToString)
        listVar.Add("Default Repaint Folder=" & sFolder_Repaints)
        listVar.Add("Manual Path to FS9.cfg=" & sPath_FS9_Cfg)
        listVar.Add("Manual Path to FSX.cfg=" & sPath_FSX_Cfg)
        ' The checkbox state is saved, not bAlwaysRenumberACs, so a change made on the panel
        ' persists.
        listVar.Add("RenumberFrom1=" & chkRenumber.Checked.ToString)
        listVar.Add("Use Structured Filename=" & CompileDialog.bUseStructuredFN.ToString)
        listVar.Add("Structured Filename Key=" & CompileDialog.sStructuredFNKey)
        listVar.Add("Last SimObjects Folder=" & sLastSimObjectsFolder)
        listVar.Add("Use Cruise Speed from Aircraft.cfg=" & bUseACCfgCruiseSpeed.ToString)
        ' Stored inverted, matching the load handler, which enables tooltips unless this reads
        ' "True".
        listVar.Add("Don't Show ToolTips=" & (Not bToolTips).ToString)
        listVar.Add("Resequence FPs Before Compile=" & CompileDialog.bResequence.ToString)
        listVar.Add("Show Airport Name=" & bShowAP_Name.ToString)
        listVar.Add("Show Airport City=" & bShowAP_City.ToString)
        listVar.Add("Show Airport UTC Offset=" & bShowAP_UTCOffset.ToString)
        listVar.Add("Save All Textures=" & bSaveAllTextures.ToString)
        listVar.Add("Use_32bit Textures=" & bUse32bitTextures.ToString)

        WriteTextFile_List(Application.StartupPath & "\AIFP.ini", listVar)

    End Sub

    ''' <summary>
    ''' Adds lookup codes to each record of listAirportList and rewrites AirportList.dat. It works
    ''' only while listAirportList is empty before the call, so that GetAirportList fills it fresh.
    ''' Every path that leaves the result False ends with the failure message at the bottom.
    ''' </summary>
    Private Function Add_IATA_to_AirportList() As Boolean

        Dim s() As String
        Dim nIndex As Integer
        Dim nFound As Integer
        Dim sTemp As String
        Dim listIATA As New List(Of String)
        Dim listFAAFS9 As New List(Of String)

        '   Procedure assumes ICAO-IATA.dat will contain IATA codes for airports not in the AirportList.dat
        'Note: ICAO-IATA.dat starts out sorted based on ICAO code
        Add_IATA_to_AirportList = False

        If listAirportList.Count = 0 Then
            If listAirport.GetAirportList() Then
                ' BinarySearch below only gives correct results while each list is in AsciiCompare
                ' order, as both files are.
                If ReadTextFile_List(Application.StartupPath & "\ICAO-IATA.dat", listIATA) > 0 Then
                    If ReadTextFile_List(Application.StartupPath & "\FS9Chg_AIFP.txt", listFAAFS9) > 0 Then
                        s = Split(listAirportList.Item(0), "|")
                        ' A first record already split into 11 fields (upper bound 10) shows the
                        ' extra field was added before, so nothing is rewritten.
                        If s.GetUpperBound(0) = 10 Then
                            '    Caution: If a subsequent edit removes the IATA included in the next release of the ICAO-IATA.dat, then find another way to confirm that the update process has been completed successfully.
                            MsgBox("AirportList.dat has already been updated.  Perhaps there was an error encountered immediately after the earlier update process.  If you are unable to display IATA codes, it will be necessary for you to regenerate it using the Airports / Regenerate AirportList.dat menu item.")
                            Add_IATA_to_AirportList = True
                        Else
                            '   All data loaded and we're ready to simply add an IATA code to the existing listAirport.
                            For nIndex = 0 To listAirportList.Count - 1

                                '   Look for IATA directly affiliated with this AP
                                s = Split(listAirportList.Item(nIndex), "|")
                                ' Field 9 plus a comma is the search key, so a key like "KJFK,"
                                ' cannot match an entry such as "KJFKX,...".
                                sTemp = s(9) & ","
                                ' Only records with fewer than 11 fields get the separator
                                ' appended to field 9. That adds one field when the record is
                                ' joined again, even if no code is found.
                                If s.GetUpperBound(0) < 10 Then
                                    s(9) &= "|"
                                    '    Perform a look-up based on the ICAO code of this airport.
                                    nFound = -listIATA.BinarySearch(sTemp, New AsciiCompare) - 1
                                    ' The bounds check covers a key that sorts after every entry,
                                    ' where nFound equals the count.
                                    If nFound < listIATA.Count AndAlso listIATA.Item(nFound).StartsWith(sTemp, StringComparison.OrdinalIgnoreCase) Then
                                        ' Takes the text after the first comma and trims it, so
                                        ' "KJFK,JFK" gives "JFK".
                                        s(9) &= (listIATA.Item(nFound) & " ").Substring(listIATA.Item(nFound).IndexOf(",") + 1).Trim
                                    End If

                                End If
                                ' The same insertion-index lookup is run for every record in the
                                ' FS9 change list. On a match, field 7 is replaced with the text
                                ' after the comma.
                                nFound = -listFAAFS9.BinarySearch(sTemp, New AsciiCompare) - 1
                                If nFound < listFAAFS9.Count AndAlso listFAAFS9.Item(nFound).StartsWith(sTemp, StringComparison.OrdinalIgnoreCase) Then
                                    s(7) = (listFAAFS9.Item(nFound) & " ").Substring(listFAAFS9.Item(nFound).IndexOf(",") + 1).Trim
                                End If

                                ' Records are rejoined with "|" in place, so the list written
                                ' below holds the updated fields.
                                listAirportList.Item(nIndex) = Join(s, "|")

                            Next

                            If WriteTextFile_List(Application.StartupPath & "\AirportList.dat", listAirportList) Then
                                MsgBox("""AirportList.dat"" has been updated.  The previous version has been labeled "".bak"". ")
                                Add_IATA_to_AirportList = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Shown on every unsuccessful path, including when listAirportList was already filled
        ' before the call.
        If Not Add_IATA_to_AirportList Then MsgBox("Unable to update AirportList.dat")

    End Function

    ''' <summary>
    ''' Runs on every activation. It syncs the radio buttons to fTargetFSVer, rescans repaints
    ''' unless the unpack message box is up, and refreshes the list and controls. It then sets the
    ''' flag StartByTimer waits for.
    ''' </summary>
    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' A value of -1 unchecks both buttons.
        rbFS9.Checked = fTargetFSVer = 0
        rbFSX.Checked = fTargetFSVer = 1

        Application.DoEvents()
        If Not Common.bUnpackMsgBox Then ScanRepaints(NewRepaints())
        RefreshACList()
        EnableControls()

        bMainPanelActivated = True

    End Sub

    ''' <summary>
    ''' Fills the header from the [main] section of listCfg and counts the loaded flight plans. It
    ''' then narrows the aircraft list so it starts to the right of the widest header label.
    ''' </summary>
    Private Sub Form_Header()

        'Display Airline Name and Callsign/Nbr FPs

        Dim sFilePath As String
        Dim lblLeftEdge As Integer
        Dim nIndex As Integer
        Dim nBatches As Integer
        Dim nLegs As Integer

        '   Set GIF image
        sFilePath = Application.StartupPath & "\airlinelogo.gif"
        If FileExists(sFilePath, False) Then
            ' The logo file removed at load is used only if it was saved again since then.
            pbLogo.ImageLocation = sFilePath
        Else    'User does not have airlinelogo.gif saved, so apply default GIF
            pbLogo.ImageLocation = Application.StartupPath & "\AIFP.gif"
        End If
        pbLogo.Load()

        'With airline & callsign blank
        lblAirline.Text = "Airline: "
        lblCallsign.Text = "Callsign: "
        lblSeason.Text = "Period/Season: "

        '   Populate title fields
        If listCfg.Count > 0 Then
            ' With no cfg lines loaded, the section search is skipped and the labels show "n/a".
            nIndex = FindCfgSection(listCfg, 0, "[main]")
        Else
            nIndex = -1
        End If
        If nIndex >= 0 Then
            sAirline = GetCfgItem(listCfg, nIndex, "Airline")
            lblAirline.Text &= sAirline
            lblCallsign.Text &= GetCfgItem(listCfg, nIndex, "Callsign")

            'Also include Airline_ICAO if it exists in the cfg file
            sFilePath = GetCfgItem(listCfg, nIndex, "Airline_ICAO")
            If sFilePath <> "" Then lblCallsign.Text &= " (" & sFilePath & ")"

            lblSeason.Text &= GetCfgItem(listCfg, nIndex, "Season")
            'Calculate Left Starting point for lbAC listbox 
            Using g As System.Drawing.Graphics = Me.CreateGraphics
                ' The width of the widest of the three filled labels sets where the aircraft list
                ' may begin.
                lblLeftEdge = CInt(Math.Max(Math.Max(g.MeasureString(lblAirline.Text, Me.Font).Width, g.MeasureString(lblCallsign.Text, Me.Font).Width), g.MeasureString(lblSeason.Text, Me.Font).Width))
            End Using

        Else
            lblLeftEdge = 0
            sAirline = ""
            lblAirline.Text &= "n/a"
            lblCallsign.Text &= "n/a"
            lblSeason.Text &= "n/a"
        End If

        nBatches = 0
        nLegs = 0
        'Number and Sum of Legs for listFP_Main
        For nIndex = 0 To listFP_Main.Count - 1
            ' Only plans with an aircraft reference number above zero are counted as flight plans,
            ' and only their legs are summed.
            If listFP_Main.Item(nIndex).ACRefNo > 0 Then
                nBatches += 1
                nLegs += listFP_Main.Item(nIndex).Legs.Count
            End If
        Next

        lblNumFPs.Text = "Flight Plans: " & nBatches.ToString
        lblNumLegs.Text = "Legs: " & nLegs.ToString

        If lblLeftEdge > 0 Then
            ' The list starts 30 pixels past the widest label, and its right edge stays where the
            ' load handler captured it. For example, with the label at X 10 and a widest label of
            ' 150, the list starts at 190; with a right edge of 600, its width is 410.
            lbAC_LeftEdge = lblAirline.Location.X + lblLeftEdge + 30
            lbAC.Location = New System.Drawing.Point(lbAC_LeftEdge, lbAC.Location.Y)
            lbAC.Width = lbAC_RightEdge - lbAC_LeftEdge
        End If

        Call RefreshACList()

    End Sub

    ''' <summary>
    ''' Called when a source file is loaded or files are merged. It renumbers the aircraft if asked,
    ''' sets the source and save paths, then redraws the header and rescans repaints.
    ''' </summary>
    Friend Sub NewSourceFile(ByVal sPath As String, ByVal bMerge As Boolean)

        If chkRenumber.Checked Then
            ' Renumbering happens before the header is rebuilt, so the counts and list reflect the
            ' new numbers.
            listAC.RenumberAircraftFrom(1, 0, False)
        End If
        If bMerge Then
            ' A merge has no single source file, so the source path and the suggested save name
            ' are cleared.
            tbPath_Source.Text = TITLE_MERGED_FILES
            sPath_Source = ""
            tbPath_Save.Text = ""
        Else
            tbPath_Source.Text = sPath
            sPath_Source = sPath
            ' The suggested save name comes from the source path, the target version and the last
            ' compile-suffix choice.
            tbPath_Save.Text = CompileDialog.MakeTrafficFileName(sPath, fTargetFSVer, CompileDialog.bLastCompile_Suffix, True)
        End If

        Form_Header()

        ScanRepaints(False)

    End Sub

    Friend Sub NewCompilePath(ByVal sPath As String)

        tbPath_Save.Text = sPath

    End Sub

    Friend Sub CloseAIFP()

        Me.Close()

    End Sub

    ''' <summary>
    ''' While the editor opened at startup is still showing, closing the panel only hides it.
    ''' Otherwise, settings are saved only when CheckForChanges allows the close, and any other
    ''' answer cancels it.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If bOpenEditorOnStartup And FPEditor.FPEditorVisible() Then
            Me.Visible = False
            e.Cancel = True
        ElseIf CheckForChanges("Close") Then
            Call SaveIniFile()
            ProgressBar.CloseProgressBars()
        Else
            e.Cancel = True
        End If

    End Sub

End Class
