#Region "Options - set according to client's requirements."
Option Explicit On
#End Region
Imports System.Windows.Forms

''' <summary>Module that collects traffic files and carries out specific functions based on the function argument.</summary>
Friend Module TrafficFiles
    ''' <summary>Holds traffic file path list.</summary>
    Dim listTrafficFiles As New List(Of String)
    ''' <summary>
    ''' Module-level so that CheckTrafficFile, which the dialog calls with only a path, can see
    ''' whether to accept FS9 files only; DoTrafficFiles sets it before ShowTree.
    ''' </summary>
    Dim bFS9FilesOnly As Boolean = False
    ''' <summary>Validate/convert/list selected traffic files or get list of installed aircraft used.</summary>
    ''' <param name="fFunction">Indicates action to be taken.</param>
    ''' <param name="listAircraft">Master list of installed aircraft.</param>
    ''' <param name="param">Aircraft to search for or airport ICAO code.</param>
    Public Sub DoTrafficFiles(ByVal fFunction As Integer, _
    ByRef listAircraft As List(Of ACFileItem), _
    ByVal param As Object)
        ' Buffer that AircraftCfg.GetAircraftCfgByTitle fills for one aircraft and GetCruiseSpeed
        ' then reads, reused for each aircraft in restore mode.
        Dim listAcCfg As New List(Of String)
        Dim sUsedCombos As New List(Of String)
        ' Airports the current file's flight plans use; it is cleared per file, then passed to
        ' ListMissingACsAndAPs and SaveUsedAPs.
        Dim DepAirportsInFPs As New List(Of String)
        Dim listMissingAP As New List(Of String)
        Dim sMissingAps As New List(Of String)
        ' Main report list for every mode: missing or used aircraft grouped under upper-cased file
        ' headers, the sorted visiting-aircraft titles, validation messages and compile failures.
        Dim sMissingACDirs As New List(Of String)
        ' Files that matched the search or were written, the latter with any note on unused
        ' airports or aircraft appended.
        Dim sFiles_Out As New List(Of String)
        Dim listATCID As New List(Of String)
        ' Reference numbers of aircraft used by the current file's plans. It is searched with
        ' BinarySearch when unused aircraft are dropped, so that step is correct only if it is in
        ' ascending order.
        Dim ACRefsUsed As New List(Of Integer)
        Dim APList As New List(Of listAP.APListItem)
        Dim FPList As New List(Of ListFP.FPListItem)
        Dim listAC_In As New List(Of listAC.ACListItem)
        Dim sAcList As New List(Of String)
        Dim APEntry As New listAP.APListItem
        Dim acFound As New ACFileItem
        Dim ACEntry As New listAC.ACListItem
        ' At most one of these action flags is true; CheckForAircraft and GetUsedAircraft have no
        ' branch of their own in the report-text chain below and take its Else defaults.
        Dim bValidate As Boolean = fFunction = Act.Validate
        Dim bFindFS9Files As Boolean = fFunction = Act.ListFS9Trafficfiles
        Dim bSearch As Boolean = fFunction = Act.Search
        Dim bFSXConvert As Boolean = fFunction = Act.ConvertFS9toX
        Dim bFindMissingAC As Boolean = fFunction = Act.MissingAircraft
        Dim bCheckForUsedAC As Boolean = fFunction = Act.CheckForAircraft
        Dim bGetUsedAC As Boolean = fFunction = Act.GetUsedAircraft
        Dim bRestoreCruiseSpeeds As Boolean = fFunction = Act.RestoreCruiseSpeeds
        Dim bFindUnusedAircraft As Boolean = fFunction = Act.FindUnusedAircraft
        Dim bFindAPFromTrafficFiles As Boolean = fFunction = Act.FindAPFromTrafficFiles
        Dim bRenamedTrafficFiles As Boolean = False
        Dim bUserRenameFSX As Boolean = False
        Dim bUpdateFSXTraffic As Boolean
        Dim bDeletedNotUsedFP As Boolean
        Dim bDeletedNotUsedAP As Boolean
        '***TreeView***
        TreeView.Initialize()
        ' The dialog is asked for selected paths only, which are read back from listSelected after
        ' ShowTree returns.
        TreeView.bTree_Path = True 'return path only
        ' FS9-only filtering applies to conversion and FS9 listing, and to the used and missing
        ' aircraft checks when the FS9 radio button is selected on the main panel.
        bFS9FilesOnly = bFSXConvert Or bFindFS9Files Or _
                       ((bCheckForUsedAC Or bFindMissingAC) And Main_Panel.rbFS9.Checked)
        If bFSXConvert Then
            TreeView.sTitle = "Traffic Files Conversion"
            TreeView.sInstructions = "Select FS9 traffic files/folders to convert"
            TreeView.sChkUser1 = "Add ""_FS9"" suffix to FS9 traffic files (if not already suffixed)"
            TreeView.sChkUser2 = "Add ""_FSX"" suffix to FSX traffic files"
            TreeView.bChkUser2 = True
            TreeView.sChkUser3 = "Delete FS9 files after conversion"
            TreeView.sChkUser4 = "Compile using ""Raw"" mode"
            TreeView.sBtnGo = "&Convert"
        ElseIf bValidate Then
            TreeView.sTitle = "Traffic Files Validation"
            TreeView.sInstructions = "Select traffic files/folders for validation"
            TreeView.sChkUser1 = "Eliminate unused airports and aircraft"
            TreeView.sBtnGo = "&Validate"
        ElseIf bSearch Then
            TreeView.sTitle = "Scan for Selected Aircraft"
            TreeView.sInstructions = "Select traffic files/folders to be scanned"
            TreeView.sBtnGo = "&Find Aircraft"
        ElseIf bFindFS9Files Then
            TreeView.sTitle = "Find FS9 Traffic Files"
            TreeView.sInstructions = "Select traffic files/folders to be scanned."
            TreeView.sBtnGo = "&Find Files"
        ElseIf bFindMissingAC Then
            TreeView.sTitle = "Identify Missing Aircraft"
            TreeView.sInstructions = "Select traffic files/folders to be checked."
            TreeView.sBtnGo = "&Check Files"
        ElseIf bCheckForUsedAC Then
            TreeView.sTitle = "Check if Aircraft Used in Traffic Files"
            TreeView.sInstructions = "Select traffic files/folders to be checked."
            TreeView.sBtnGo = "&Check Files"
        ElseIf bGetUsedAC Then
            TreeView.sTitle = "Identify Aircraft Used in Traffic Files"
            TreeView.sInstructions = "Select traffic files/folders to be checked."
            TreeView.sBtnGo = "&Check Files"
        ElseIf bRestoreCruiseSpeeds Then
            TreeView.sTitle = "Restore A/C Cruise Speeds"
            TreeView.sInstructions = "Select traffic files/folders to be restored."
            TreeView.sBtnGo = "&Restore"
        ElseIf bFindUnusedAircraft Then
            TreeView.sTitle = "Identify Unused Aircraft"
            TreeView.sInstructions = "Select traffic files/folders to be checked."
            TreeView.sBtnGo = "&Check Files"
        ElseIf bFindAPFromTrafficFiles Then
            TreeView.sTitle = "Identify Aircraft that Visit " & param.ToString
            TreeView.sInstructions = "Select traffic files/folders to be scanned."
            TreeView.sBtnGo = "&Scan Files"
        End If
        ' Only .bgl files are offered, with checkboxes, and each candidate is passed to
        ' CheckTrafficFile, whose non-negative result is returned to the dialog.
        TreeView.sFileTemplate = "*.bgl"
        TreeView.bCheckboxes = True
        TreeView.bFiles = True
        TreeView.pQualify_File = AddressOf CheckTrafficFile
        TreeView.ShowTree()
        'Add the list of selected items to listTraffic files
        listTrafficFiles.Clear()
        ' listTrafficFiles is used for the empty check and the progress bar total; the processing
        ' loop itself walks TreeView.listSelected.
        listTrafficFiles.AddRange(TreeView.listSelected)
        'Rev 2.2.3 
        Dim sAcMsg As String = ""
        If listTrafficFiles.Count > 0 Then
            'Rev 2.2.3
            Dim sWhat As String
            Dim sValidated As String
            Dim sAppend As String
            If bFSXConvert Then
                sWhat = "Converting"
                sAppend = "were successfully converted for use with FSX:"
                sValidated = "CONVERSION REPORT"
                ' Raw compile mode comes from the fourth dialog checkbox and is set only for
                ' conversion runs.
                bCompileRaw = TreeView.bChkUser4
            ElseIf bRestoreCruiseSpeeds Then
                sWhat = "Restoring cruise speeds in"
                sAppend = "had their A/C cruise speeds restored for installed A/Cs:"
                sValidated = "CONVERSION REPORT"
            ElseIf bValidate Then
                sWhat = "Validating"
                sAppend = "were validated:"
                sValidated = "VALIDATION REPORT"
            ElseIf bSearch Then
                sWhat = "Searching"
                sAppend = "use the selected aircraft:"
                sValidated = "AIRCRAFT IN TRAFFIC FILES"
                sAcMsg = "Selected aircraft not used"
            ElseIf bFindFS9Files Then
                sWhat = "Listing"
                sAppend = "were found:"
                sValidated = "FS9 TRAFFIC FILES"
                sAcMsg = "No FS9 traffic files found"
            ElseIf bFindMissingAC Then
                sWhat = "Scanning"
                sAppend = ""
                sValidated = "MISSING AIRCRAFT REQUIRED FOR TRAFFIC FILES"
                sAcMsg = "All required aircraft available"
            ElseIf bFindUnusedAircraft Then
                sWhat = "Scanning"
                sAppend = ""
                sValidated = "INSTALLED AIRCRAFT NOT USED IN TRAFFIC FILES"
                sAcMsg = "All aircraft are used"
            ElseIf bFindAPFromTrafficFiles Then
                sWhat = "Scanning"
                sAppend = ""
                sValidated = "AIRCRAFT VISITING " & param.ToString & _
                              " IN SELECTED TRAFFIC FILES"
                sAcMsg = param.ToString & " not found in selected traffic files"
            Else
                sWhat = "Scanning"
                sAppend = "use one or more of the specified aircraft:"
                sValidated = "ONE OR MORE SELECTED AIRCRAFT IN TRAFFIC FILES"
                sAcMsg = "Selected aircraft not used"
            End If
            ' Output format follows the main panel's FSX radio button; conversion later forces FSX
            ' for each file it writes.
            bFSX_Format = Main_Panel.rbFSX.Checked
            '####### For Converting Decompiled FS9 Traffic Files #######
            Dim sTrafficDir As String = ""
            If bFSXConvert Then
                ' Rev 2.2.3
                sTrafficDir = BrowseFolders(sLastTrafficFile_Dir, _
                "Please select the destination folder for the FSX traffic files")
                ' An empty result from the folder browser is taken as a cancel, so the run ends
                ' before any progress bar is opened or file is touched.
                If sTrafficDir = "" Then Exit Sub
            End If
            '##########################################################
            ProgressBar.NewProgressBar_1(listTrafficFiles.Count, sWhat & " traffic files", _
                                         "Find/Validate/Convert")
            Dim sMsg As String
            Dim sReportToOutput As String = ""
            sMissingAps.Clear()
            Dim sTitle As String = ""
            Dim sPrefix As String = ""
            Dim sSuffix As String = ""
            ' For the unused-aircraft check, every installed title is lower-cased and sorted so it
            ' can be found with BinarySearch. Each title found in a traffic file is removed, so
            ' the titles left at the end are the unused ones.
            If bFindUnusedAircraft And Not (listAircraft Is Nothing) Then
                For Each acList In listAircraft
                    sAcList.Add(acList.Title.ToLower)
                Next
                sAcList.Sort()
            ElseIf bFSXConvert And TreeView.bChkUser3 Then
                ' Deletion needs a second confirmation; if the user does not answer Yes, the
                ' dialog's delete checkbox is cleared.
                If MsgBox("Please confirm FS9 files are to be deleted following conversion", _
                          MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    TreeView.chkUser3.Checked = False
                End If
            End If
            Dim iAC As Integer
            Dim iActual, iAims As Integer
            Dim iUserRenameFSX As Integer
            Dim tmpAPList As List(Of listAP.APListItem)
            Dim tmpFPList As List(Of ListFP.FPListItem)
            For Each sPath In TreeView.listSelected
                ProgressBar.IncProgressBar_1(1)
                ' The abort flag is checked after the progress step, so a file already being
                ' handled finishes its current stage first.
                If bAbort Then Exit For
                ' The FSX-update and FSX-airport flags are reset for each file, because only an
                ' already-converted file in conversion mode sets them.
                bUpdateFSXTraffic = False
                bFSX_Airports = False
                'set default 
                Dim sPrompt As String
                If bFindFS9Files Then
                    sFiles_Out.Add(sPath)
                ElseIf bSearch Then
                    ' param is an Object and is assigned to a String here, so the search value
                    ' must convert to text.
                    sPrompt = param
                    If FindACInTrafficFile(sPath, sPrompt) Then sFiles_Out.Add(sPath)
                ElseIf bCheckForUsedAC Or bGetUsedAC Or _
                       bFindMissingAC Or bFindUnusedAircraft Then
                    listAC_In.Clear()
                    ' These actions read only the aircraft list, so new empty references are
                    ' passed for the airport and flight plan outputs.
                    tmpAPList = Nothing
                    tmpFPList = Nothing
                    If DecompileTrafficBGL(sPath, tmpAPList, listAC_In, _
                                           tmpFPList, False) Then
                        Dim msgSent As Boolean = False
                        For iAC = 0 To listAC_In.Count - 1
                            If bFindUnusedAircraft Then
                                sTitle = listAC_In(iAC).Title.ToLower
                                ' Titles from the traffic file are lower-cased to match the
                                ' lower-cased sorted installed list.
                                Dim index As Integer = sAcList.BinarySearch(sTitle)
                                ' A negative BinarySearch result is the complement of the
                                ' insertion point, so -index is the slot just after it; for
                                ' example -3 gives slot 3, which is tested with a case-insensitive
                                ' compare and taken if it matches.
                                If index < 0 Then
                                    If -index < sAcList.Count Then
                                        If sAcList(-index).Equals(sTitle, StringComparison.OrdinalIgnoreCase) Then
                                            index = -index
                                        End If
                                    End If
                                End If
                                ' Each matched title is removed once, so a later file using the
                                ' same aircraft finds nothing more to remove.
                                If index >= 0 Then sAcList.RemoveAt(index)
                            ElseIf Not (listAircraft Is Nothing) Then
                                ' A non-empty Folder on the returned item is treated as meaning
                                ' the aircraft is installed.
                                acFound = CollectAircraft.GetACFileItem _
                                (listAC_In(iAC).Title, listAircraft)
                                ' A file counts as using the aircraft as soon as one installed
                                ' aircraft is found, so the rest of that file is skipped.
                                If bCheckForUsedAC And acFound.Folder <> "" Then
                                    sFiles_Out.Add(sPath)
                                    Exit For
                                ElseIf bFindMissingAC Xor acFound.Folder <> "" Then
                                    ' The file header is added once per file, before its first
                                    ' listed aircraft.
                                    If Not msgSent Then
                                        sMissingACDirs.Add(vbNewLine & sPath.ToUpper)
                                        msgSent = True
                                    End If
                                    sMissingACDirs.Add("    " & listAC_In(iAC).Title)
                                End If
                            End If
                        Next
                    End If
                ElseIf bFindAPFromTrafficFiles Then
                    APList.Clear()
                    listAC_In.Clear()
                    FPList.Clear()
                    If DecompileTrafficBGL(sPath, APList, listAC_In, FPList, False) Then
                        ' Every airport entry whose ICAO matches param, ignoring case, causes all
                        ' flight plans to be scanned; the sorted insert below stops duplicate
                        ' titles.
                        For iAC = APList.Count - 1 To 0 Step -1
                            If APList(iAC).ICAO.Equals(param.ToString, StringComparison.OrdinalIgnoreCase) Then
                                For Each FPItem In FPList
                                    Dim sAcTitle As String = ""
                                    For iAims = 0 To listAC_In.Count - 1
                                        ' A plan's aircraft is found by a linear search on RefNo;
                                        ' a plan whose reference matches no aircraft gets an empty
                                        ' title and is skipped.
                                        If listAC_In(iAims).RefNo = FPItem.ACRefNo Then
                                            sAcTitle = listAC_In(iAims).Title
                                            Exit For
                                        End If
                                    Next
                                    If sAcTitle <> "" Then
                                        ' The list is kept sorted under AsciiCompare, and a title
                                        ' is inserted only when absent, at the complement of the
                                        ' returned index; for example -3 inserts at position 2.
                                        iActual = sMissingACDirs.BinarySearch(sAcTitle, New Utilities.AsciiCompare)
                                        If iActual < 0 Then
                                            For Each leg In FPItem.Legs
                                                ' Only plans with at least one leg whose destination
                                                ' is the airport add their aircraft, once per title.
                                                If leg.Dest_ICAO.Equals(param.ToString, StringComparison.OrdinalIgnoreCase) Then
                                                    sMissingACDirs.Insert(-iActual - 1, sAcTitle)
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Else
                    'convert or validate flight files
                    Try
                        ' sPrefix is used later as the file's folder, and sTitle is used as the
                        ' base name for progress text, suffix checks and the output file.
                        ParseFilePath(sPath, sPrefix, sTitle, sSuffix)
                        ProgressBar.UpdateProgressBar_1(-1, -1, sWhat & " " & _
                                                        sTitle)
                        ' In conversion mode a file already suffixed as FSX is asked about. The
                        ' first one offers to treat all such files as already converted: Yes
                        ' applies to all, No asks about this file only, and Cancel stops the run.
                        ' Later ones are asked about one by one unless Yes-to-all was given.
                        If bFSXConvert And CheckVerSuffix(sTitle, False) = FifthInd.FSX Then
                            If Not bRenamedTrafficFiles Then
                                bRenamedTrafficFiles = True
                                iUserRenameFSX = MsgBox("""" & sPath & _
                                       """ appears to have already been converted " & _
                                       "with FP_FS9_FSX.  " & _
                                       "Do you want all FS9 files whose names are " & _
                                       "suffixed with ""_FSX"" to be treated as if " & _
                                       "they have been converted with that utility?", _
                                       MsgBoxStyle.YesNoCancel)
                                If iUserRenameFSX = MsgBoxResult.Cancel Then
                                    bAbort = True
                                    Exit For
                                Else
                                    bUserRenameFSX = (iUserRenameFSX = MsgBoxResult.Yes)
                                    If Not bUserRenameFSX Then
                                        bUpdateFSXTraffic = (MsgBox("How about this one?", _
                                                                     MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                                    Else
                                        bUpdateFSXTraffic = True
                                    End If
                                End If
                            Else
                                If Not bUserRenameFSX Then
                                    iUserRenameFSX = MsgBox("""" & sPath & _
                                            """ appears to have already been converted " & _
                                            "with FP_FS9_FSX.  " & _
                                            "Do you want it treated accordingly?", _
                                            MsgBoxStyle.YesNoCancel)
                                    If iUserRenameFSX = MsgBoxResult.Cancel Then
                                        bAbort = True
                                        Exit For
                                    Else
                                        bUpdateFSXTraffic = (iUserRenameFSX = MsgBoxResult.Yes)
                                    End If
                                Else
                                    bUpdateFSXTraffic = True
                                End If
                            End If
                            'Rev 2.2.3
                            bFSX_Airports = bUpdateFSXTraffic
                        End If
                        ' The FS9 suffix is added only when the title does not already carry it
                        ' and the first conversion option is ticked.
                        If CheckVerSuffix(sTitle, True) <> FifthInd.FS9 Then
                            If bFSXConvert AndAlso TreeView.bChkUser1 Then
                                'Add _FS9 suffix to FS9 traffic file if not there already.
                                sMsg = sTitle & "_FS9.bgl"
                                My.Computer.FileSystem.RenameFile(sPath, sMsg)
                                sPath = sPrefix & "\" & sMsg
                            End If
                        End If
                        APList.Clear()
                        FPList.Clear()
                        listAC_In.Clear()
                        If DecompileTrafficBGL(sPath, APList, listAC_In, FPList, bUpdateFSXTraffic) Then
                            'rev 2.2.2
                            ProgressBar.NewProgressBar_2(APList.Count + FPList.Count, _
                                                         "Loading traffic file data", "Convert")
                            ' Airports are put into ICAO order with Compare_ICAO before any flight
                            ' plan is validated or converted.
                            APList.Sort(New listAP.APListItem.Compare_ICAO)
                            If bAbort Then Exit For
                            ProgressBar.UpdateProgressBar_2(-1, -1, "Validating and converting flight plans")
                            ' Plans are numbered from 1 in list order, so the third plan gets 3.
                            Dim iFPRefNo As Integer = 1 'flight plan unique identifier
                            Dim bHasNoValidFPs As Boolean = False
                            Dim bHasBadFP As Boolean = False
                            ACRefsUsed.Clear()
                            DepAirportsInFPs.Clear()
                            listMissingAP.Clear()
                            listATCID.Clear()
                            For Each FPitem In FPList
                                ProgressBar.IncProgressBar_2(1)
                                If bAbort Then Exit For
                                Application.DoEvents()
                                sReportToOutput = "" 'Rev 2.2.2
                                ' Each plan starts as valid; the validate or convert routine may
                                ' clear the flag, which marks the whole file as bad.
                                FPitem.Valid = True
                                ' Validation and cruise-speed restore both use ValidateFP;
                                ' conversion uses ConvertFP9ToX and then records the plan's
                                ' aircraft and airports with ListUsedACandAP.
                                If bValidate Or bRestoreCruiseSpeeds Then
                                    ValidateFP(FPitem, listAC_In, APList, -1, iFPRefNo, listATCID, _
                                                ACRefsUsed, DepAirportsInFPs, True, False)
                                Else
                                    'Rev 2.2.3
                                    ConvertFP9ToX(FPitem, listAC_In, APList, sReportToOutput, _
                                                  DepAirportsInFPs, False, True)
                                    ListUsedACandAP(FPitem, ACRefsUsed, DepAirportsInFPs, False)
                                End If
                                If Not FPitem.Valid Then
                                    MsgBox("""" & sPath & _
                                    """ contains serious errors and cannot be " & _
                                    "converted/compiled.  " & _
                                    "Please refer to the consolidated report " & _
                                    "that will be output.")
                                    bHasBadFP = True
                                End If
                                ' True once listATCID has messages; in that case the file header
                                ' has already been added to the report, and the later sections use
                                ' this flag to avoid adding it again.
                                bHasNoValidFPs = listATCID.Count > 0
                                iFPRefNo += 1
                            Next
                            ' Abort leaves the file loop here; the second progress bar is closed
                            ' by CloseProgressBars after the loop.
                            If bAbort Then
                                Exit For
                            ElseIf listATCID.Count > 0 Then
                                sMissingACDirs.Add(vbNewLine & sPath.ToUpper)
                                sMissingACDirs.AddRange(listATCID)
                            End If
                            Dim listMissingAC As List(Of Integer) = Nothing
                            Dim listUnusedAC As List(Of Integer) = Nothing
                            ' Fills listMissingAP with airports the plans need that are not in
                            ' APList.
                            ListMissingACsAndAPs(listAC_In, APList, listMissingAC, DepAirportsInFPs, _
                                                 listUnusedAC, listMissingAP)
                            If bRestoreCruiseSpeeds Then
                                ' listATCID is reused for restore messages; its validation
                                ' messages were already copied into the report above.
                                listATCID.Clear()
                                For iAC = 0 To listAC_In.Count - 1
                                    If AircraftCfg.GetAircraftCfgByTitle(listAcCfg, listAC_In(iAC).Title, _
                                                                           fTargetFSVer) <> "" Then
                                        listAC_In(iAC).Cruise = AircraftCfg.GetCruiseSpeed(listAcCfg)
                                    Else
                                        listATCID.Add("AC#" & listAC_In(iAC).RefNo.ToString & _
                                            " - " & listAC_In(iAC).Title & " - not available on system; " & _
                                            "unable to restore cruise speed")
                                    End If
                                    If bAbort Then Exit For
                                Next
                                If listATCID.Count > 0 Then
                                    If Not bHasNoValidFPs Then sMissingACDirs.Add(vbNewLine & sPath.ToUpper)
                                    sMissingACDirs.Add("")
                                    sMissingACDirs.AddRange(listATCID)
                                End If
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            If listMissingAP.Count > 0 Then
                                ' The list is walked backwards so RemoveAt does not shift entries
                                ' not yet visited. Airports whose position is known from APList
                                ' are removed and added once to sMissingAps, which feeds the
                                ' positional note in the final report.
                                For I = listMissingAP.Count - 1 To 0 Step -1
                                    sMsg = listMissingAP(I)
                                    If APPositionKnown_ICAO(APList, sMsg) Then
                                        listMissingAP.RemoveAt(I)
                                        Utilities.MakeUniqueList_Str(sMissingAps, sMsg)
                                    End If
                                Next
                                ' Airports still left have no known position and are reported
                                ' against this file.
                                If listMissingAP.Count > 0 Then
                                    If Not bHasNoValidFPs Then sMissingACDirs.Add(vbNewLine & sPath)
                                    sMissingACDirs.Add(vbNewLine & "Airport(s): " & _
                                                        UniqueListMsg(listMissingAP, False) & _
                                                        " are missing from the decompiled airport list.")
                                End If
                            End If
                            ProgressBar.CloseProgressBar_2()
                            ' A file with any plan marked invalid is never written or compiled.
                            If Not bHasBadFP Then
                                Dim sDeletePath As String = ""
                                If bFSXConvert Then
                                    If TreeView.bChkUser3 Then
                                        ' The source file is deleted only when the user confirmed
                                        ' deletion at the start of the run, and only once the
                                        ' converted file is written.
                                        sDeletePath = sPath
                                    End If
                                    ' The converted file goes to the chosen folder as the title
                                    ' plus an optional _FSX suffix and .bgl, and is always
                                    ' compiled in FSX format.
                                    bFSX_Format = True
                                    sPath = sTrafficDir & "\" & sTitle
                                    If TreeView.bChkUser2 Then sPath &= "_FSX"
                                    sPath &= ".bgl"
                                End If
                                ' The output path is backed up before compiling; for validation
                                ' and restore this is the source file itself.
                                Utilities.BackupFile(sPath)
                                ' SaveUsedAPs is called only when plans used any airports, and its
                                ' result records whether unused airports were dropped.
                                If DepAirportsInFPs.Count > 0 Then
                                    bDeletedNotUsedAP = SaveUsedAPs(APList, DepAirportsInFPs, _
                                                    sMissingACDirs, True)
                                Else
                                    bDeletedNotUsedAP = False
                                End If
                                'Get rid of aircraft not used any lone
                                bDeletedNotUsedFP = False
                                ' The list is walked backwards so removals are safe; any aircraft
                                ' whose RefNo no plan uses is dropped before compiling.
                                For iAC = listAC_In.Count - 1 To 0 Step -1
                                    If ACRefsUsed.BinarySearch(listAC_In(iAC).RefNo) < 0 Then
                                        listAC_In.RemoveAt(iAC)
                                        bDeletedNotUsedFP = True
                                    End If
                                Next
                                ' Validation without the remove-unused option skips compiling and
                                ' counts as success, so the file stays as it was. In all other
                                ' cases OrElse runs the compiler, and IIf picks FSX or FS9 format
                                ' from bFSX_Format.
                                If (bValidate And Not TreeView.bChkUser1) _
                                OrElse Compiler.CompileTrafficFile(sPath, FPList, APList, listAC_In, _
                                    IIf(bFSX_Format, FifthInd.FSX, FifthInd.FS9)) Then
                                    ' A source that is also the output was overwritten instead.
                                    If sDeletePath <> "" AndAlso Not sDeletePath.Equals(sPath, StringComparison.OrdinalIgnoreCase) Then Utilities.DeleteFile(sDeletePath)
                                    ' The note on unused airports or aircraft is added only
                                    ' outside restore mode, with its wording depending on convert
                                    ' mode or the remove option.
                                    sMsg = ""
                                    If Not bRestoreCruiseSpeeds Then
                                        If bDeletedNotUsedAP Or bDeletedNotUsedFP Then
                                            sMsg &= " (contained unused airports/aircraft"
                                            If bFSXConvert Then
                                                sMsg &= " which were not processed"
                                            ElseIf TreeView.bChkUser1 Then
                                                sMsg &= " which were removed"
                                            End If
                                        End If
                                        If sMsg <> "" Then sMsg &= ")"
                                    End If
                                    sFiles_Out.Add(sPath & sMsg)
                                Else
                                    Dim sBadCompile As String = ""
                                    ' The failure reason names the first empty list, checking
                                    ' plans, then aircraft, then airports; plans present but every
                                    ' aircraft dropped gives "aircraft".
                                    If FPList.Count = 0 Then
                                        sBadCompile = "flight plans"
                                    ElseIf listAC_In.Count = 0 Then
                                        sBadCompile = "aircraft"
                                    ElseIf APList.Count = 0 Then
                                        sBadCompile = "airports"
                                    Else
                                        sBadCompile = ""
                                    End If
                                    If sBadCompile <> "" Then _
                                        sBadCompile = _
                                        " due to the file not containing any " & _
                                        sBadCompile
                                    sBadCompile = "Failed to re-compile" & _
                                                        sBadCompile
                                    sMissingACDirs.Add(vbNewLine & sBadCompile)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' An exception stops only the current file; it is shown to the user and
                        ' the loop moves on to the next file.
                        MsgBox("AI Flight Planner encountered unexpected difficulty " & _
                           sWhat.ToLower & " """ & sPath & """." & vbCrLf & vbCrLf & _
                           ex.Message)
                    End Try
                End If
            Next
            ProgressBar.CloseProgressBars()
            ' For the unused-aircraft check, the titles left in sAcList are reported, and the
            ' other lists are ignored.
            If bFindUnusedAircraft And sAcList.Count > 0 Then
                'This identifies aircraft not used in any traffic file
                sMsg = "Selected " & sTargetFSVer & " aircraft not used in any specified traffic file"
                OutputListMsg(sAcList, sValidated, sMsg, Nothing, Nothing, "")
            ElseIf sMissingACDirs.Count > 0 Or sFiles_Out.Count > 0 Then
                ' CheckForAircraft reports files, GetUsedAircraft and the missing check report the
                ' grouped aircraft lists, and the airport scan reports its sorted titles.
                If bCheckForUsedAC And sFiles_Out.Count > 0 Then
                    'This identifies traffic files using selected aircraft
                    sMsg = "Selected " & sTargetFSVer & " aircraft used in specified traffic files"
                    OutputListMsg(sFiles_Out, sValidated, sMsg, Nothing, Nothing, "")
                ElseIf bGetUsedAC And sMissingACDirs.Count > 0 Then
                    sMsg = "Selected " & sTargetFSVer & " aircraft used in specified traffic files"
                    OutputListMsg(sMissingACDirs, sValidated, sMsg, Nothing, Nothing, "")
                ElseIf bFindMissingAC And sMissingACDirs.Count > 0 Then
                    sMsg = "Missing " & sTargetFSVer & " Aircraft Report"
                    OutputListMsg(sMissingACDirs, sValidated, sMsg, Nothing, Nothing, "")
                ElseIf bFindAPFromTrafficFiles Then
                    OutputListMsg(sMissingACDirs, sValidated, "", Nothing, Nothing, "")
                Else
                    ' The combined report puts the file list with its heading first, then a blank
                    ' line, then the validation heading and messages, built by inserting each part
                    ' at position 0 in reverse order.
                    If sFiles_Out.Count > 0 Then
                        sFiles_Out.Insert(0, vbNewLine & "The following traffic files " & _
                                      sAppend & vbNewLine)
                    End If
                    If sMissingACDirs.Count > 0 Then sMissingACDirs.Insert(0, _
                    "The following validation errors or other situations exist:")
                    sMissingACDirs.Insert(0, "")
                    sMissingACDirs.InsertRange(0, sFiles_Out)
                    sMsg = "Traffic File Processing Report"
                    OutputListMsg(sMissingACDirs, sValidated, sMsg, Nothing, sMissingAps, _
                        "The positional information from the decompiled FS9 traffic file has been used.")
                End If
            Else
                ' With nothing to report, only modes that set sAcMsg show a message, closed after
                ' 2000; convert, validate and restore runs show nothing.
                If sAcMsg <> "" Then
                    MessageBox_NonModal.MsgBox_NonModal(sAcMsg, 0, 2000, False)
                End If
            End If
        Else
            ' Reached when the dialog returns no selected paths.
            MsgBox("No traffic files found/selected")
        End If
    End Sub
    ''' <summary>Delegate calls IsTrafficFile.</summary>
    ''' <param name="sPath">Path to check (can be a folder)</param>
    ''' <returns>Negative on error; otherwise the result of IsTrafficFile.</returns>
    Private Function CheckTrafficFile(ByRef sPath As String) As Integer
        ' IsTrafficFile is given the module's FS9-only flag, and a negative result is shown as an
        ' access error before being returned to the dialog.
        Dim iResult As Integer = IsTrafficFile(sPath, bFS9FilesOnly)
        If iResult < 0 Then MsgBox("Unable to access/open " & sPath)
        Return iResult
    End Function
End Module
