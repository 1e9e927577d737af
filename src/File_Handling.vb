''' <summary>
''' Loads, validates and saves the flight-plan, aircraft and airport lists, and builds the
''' file-dialog filter strings for them. LoadFile is the hub: ReloadLastFile and LoadMainFile clear
''' lists and then call it, and it picks a route by file type. Compiled traffic files go through
''' GetTrafficFile. Zip archives are unpacked and then read like a text file set. A text set is read
''' by GetAircraftFile, GetAirportFile and GetFlightPlanFile in that order, because plan lines look
''' up aircraft cruise speeds and airport positions. The per-line parsers and the ...ToFileLine
''' writers share one comma layout, so SaveToFile output reloads through them. The module-wide
''' bAbort flag is reset by LoadFile and checked after each step, so any reader can stop the whole
''' load.
''' </summary>
Module File_Handling
#Region "Constants"
    ''' <summary>
    ''' Progress text shared by LoadFile and GetTrafficFile when the path being loaded equals
    ''' sLastFileLoaded, so a reload is labelled differently from a fresh load.
    ''' </summary>
    Private Const MSG_RELOAD As String = "Reloading and validating last-loaded file"
#End Region

#Region "Methods Visible Externally"
    ''' <summary>
    ''' Reloads sLastFileLoaded into the given lists. The lists are cleared first, so LoadFile sees
    ''' an empty plan list and treats the call as a fresh load rather than a merge. When no file was
    ''' loaded before, or the file has gone, the function ends without a Return and so gives False.
    ''' The missing-file message appears only when bErrMsg is True; LoadFile's abort path passes
    ''' False to stay silent.
    ''' </summary>
    Friend Function ReloadLastFile(ByRef listFP As List(Of ListFP.FPListItem), ByRef listAC As List(Of listAC.ACListItem),
                                   ByRef listAP As List(Of listAP.APListItem), ByVal bErrMsg As Boolean) As Boolean
        If sLastFileLoaded <> "" Then
            If FileExists(sLastFileLoaded, False) Then
                listFP.Clear
                listAC.Clear
                listAP.Clear

                Return LoadFile(sLastFileLoaded, listFP, listAC, listAP)
            Else
                If bErrMsg Then MsgBox("Last file loaded no longer exists")
            End If
        End If
    End Function

    ''' <summary>
    ''' Replaces the main lists with the contents of sPath. Clearing all three main lists makes
    ''' LoadFile take its fresh-load branch, and each editor list-change hook is told before the
    ''' load starts. An empty or missing path falls through and gives False.
    ''' </summary>
    Friend Function LoadMainFile(ByVal sPath As String) As Boolean
        If sPath <> "" Then
            If FileExists(sPath, True) Then
                listFP_Main.Clear
                listAC_Main.Clear
                listAP_Main.Clear

                FPEditor.FPListChanged(-2, False, -1)
                FPEditor.ACListChanged(-2, False, -1)
                FPEditor.APListChanged(-2, False, -1)
                FPEditor.LGListChanged(-2, False, -1)

                Return LoadFile(sPath, listFP_Main, listAC_Main, listAP_Main)
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a FileDialog-style filter, a run of "description|pattern" pairs, always ending with
    ''' "All files (*.*)|*.*". A type starting with "*" gives the combined source filters. The .bgl
    ''' and .zip entries are added only when the description text chosen first mentions them, so
    ''' that first choice decides the whole set.
    ''' </summary>
    Friend Function MakeFileFilter(ByVal sTemplate As String, ByVal sType As String) As String
        If sType.StartsWith("*") Then
            Dim sFilter As String

            ' Example with an empty template: the description ends up as "AIFP Source Files
            ' (Flightplans*.txt;Traffic*.bgl; *.zip)". The pattern gets Traffic*.bgl and ;*.zip
            ' appended. Then come " files (*.txt)|*.txt", a Traffic entry, a Compressed entry and
            ' the All files entry.
            If sTemplate = "" Then
                sFilter = "AIFP Source Files (Flightplans*.txt;Traffic*.bgl; *.zip"
            Else
                If sTemplate = "Aircraft"
                    sFilter = "Aircraft/Traffic Files (Aircraft*.txt; *.bgl"
                Else
                    sFilter = "FP Text Files (Flightplans*.txt; *.zip"
                End If
            End If

            ' With template "Aircraft" the first pair becomes "Aircraft/Traffic Files
            ' (Aircraft*.txt; *.bgl)|Aircraft*.txt;Traffic*.bgl". No zip entry follows, because
            ' "*.zip" never appears in that description.
            If sTemplate = "Aircraft"
                sFilter &= ")|Aircraft*.txt;"
            Else
                sFilter &= ")|Flightplans*.txt;"
            End If
            ' These IndexOf tests read back the description built above. They are not re-testing
            ' the template.
            If sFilter.IndexOf("*.bgl") >= 0 Then
                sFilter &= "Traffic*.bgl"
            End If
            If sFilter.IndexOf("*.zip") >= 0 Then
                sFilter &= ";*.zip"
            End If

            Dim sFilterType As String = sTemplate & "*.txt"
            sFilter &= "|" & sTemplate & " files (" & sFilterType & ")|" & sFilterType

            If sFilter.IndexOf("*.bgl") >= 0 Then
                sFilterType = "Traffic*.bgl"
                sFilter &= "|Traffic files (" & sFilterType & ")|" & sFilterType
            End If

            If sFilter.IndexOf("*.zip") >= 0 Then
                sFilterType = "*.zip"
                sFilter &= "|Compressed files (" & sFilterType & ")|" & sFilterType
            End If

            Return sFilter & "|All files (*.*)|*.*"
        Else
            ' Single-type filter. Example: template "Aircraft", type "txt" and bBackupFiles False
            ' give "Aircraft files (Aircraft*.txt)|Aircraft*.txt|Backup files
            ' (Aircraft*.bak)|Aircraft*.bak|All .txt files (*.txt)|*.txt|All files (*.*)|*.*".
            Dim sFilterType As String
            Dim sFilter As String

            If sType.Equals("cfg", StringComparison.OrdinalIgnoreCase) Then
                sFilter = "FS Config files (*.cfg)|*.cfg"
            Else
                sFilterType = sTemplate & "*." & sType
                sFilter = sTemplate & " files (" & sFilterType & ")|" & sFilterType
                ' The backup pair is offered only when bBackupFiles is False, and never for the
                ' Traffic template.
                If Not bBackupFiles And sTemplate <> "Traffic" Then
                    sFilter &= "|Backup files (" & sTemplate & "*.bak)|" & sTemplate & "*.bak"
                End If
                ' For bgl no "All .bgl files" pair is added; the template pair and All files are
                ' the only entries.
                If Not sType.Equals("bgl", StringComparison.OrdinalIgnoreCase) Then
                    sFilter &= "|All ." & sType & " files (*." & sType & ")|*." & sType
                End If
            End If
            Return sFilter & "|All files (*.*)|*.*"
        End If
    End Function

    ''' <summary>
    ''' Loads a .txt, .bgl or .zip file into the given lists and reports what it finds. A Nothing
    ''' list is replaced by a local list; because the parameters are ByRef, the caller's variable
    ''' then refers to that list. On abort it falls back to the previously loaded file, or else
    ''' clears everything. The ObjectDisposedException handler leaves the function without a Return,
    ''' which gives False.
    ''' </summary>
    Friend Function LoadFile(ByVal sPath As String, ByRef listFP As List(Of ListFP.FPListItem),
                             ByRef listAC As List(Of listAC.ACListItem), ByRef listAP As List(Of listAP.APListItem)) As Boolean
        Dim bMergingFPs As Boolean = False
        Dim bNew As Boolean
        Dim bCurrentFile As Boolean
        Dim bSaveUsedAPs As Boolean
        Dim sAircraftFile As String
        Dim bLoadedFile As Boolean = False
        Dim lBGLFileLen As Long
        Dim listAC_Rel As New List(Of listAC.ACListItem)
        Dim listAP_Rel As New List(Of listAP.APListItem)
        Dim listWork As New List(Of String)
        Dim listFP_Rel As New List(Of ListFP.FPListItem)
        Dim listReport As New List(Of String)
        Dim listUsedACs As New List(Of Integer)
        Dim listUsedAPs As New List(Of String)
        Dim listMissingACs As New List(Of Integer)
        Dim listMissingAPs As New List(Of String)

        ' Lets pending window messages run before the long load starts, so the dialog that chose
        ' the file can finish repainting.
        Application.DoEvents

        Try
            Dim bLoadedBGLFile As Boolean = False
            Dim sTextFilePath As String
            Dim sAirportFilePath As String
            Dim sAircraftFilePath As String
            Dim sConfigFilePath As String
            Dim sTrafficPath As String
            Dim sUnzipFolder, sFileType As String
            Dim sFSVersion As String
            Dim sMsg As String

            ' bAbort is the module-wide stop flag. Every reader below sets it on failure or cancel
            ' and checks it inside its loops, so it must start False here.
            bAbort = False
            bMergingFPs = False
            sTextFilePath = ""
            sAircraftFilePath = ""
            sAirportFilePath = ""
            sConfigFilePath = ""
            sTrafficPath = ""
            ' True when re-reading the file already loaded. That suppresses the "not found.
            ' Continue?" prompts and selects MSG_RELOAD as the progress text.
            bCurrentFile = (sPath = sLastFileLoaded)
            bFSX_Airports = False
            ' Aircraft-only mode is chosen by passing Nothing for the plan and airport lists but a
            ' real aircraft list. In this mode sPath is itself the aircraft file, and no plan-file
            ' side effects, config handling or editor notifications happen.
            bNew = (listFP Is Nothing) And listAC IsNot Nothing And listAP Is Nothing
            If listFP IsNot Nothing Then
                sTextFilePath = sPath
                ' An empty plan list means a fresh load, which discards any previous config lines.
                ' A non-empty list means the new file is merged into the held plans.
                If listFP.Count = 0
                    listCfg.Clear
                Else
                    bMergingFPs = True
                    ' The plans already held keep their airports when the merged file's unused
                    ' airports are dropped.
                    For Each fpHeld As AIFP2.ListFP.FPListItem In listFP
                        ListUsedACandAP(fpHeld, listUsedACs, listUsedAPs, False)
                    Next
                End If
            Else
                ' The passed list was Nothing, so a throwaway list is used; plans parsed from a
                ' traffic file in aircraft-only mode land here.
                listFP = listFP_Rel
            End If
            If listAC Is Nothing Then listAC = listAC_Rel
            If listAP Is Nothing Then listAP = listAP_Rel

            'Confirm that the passed file exists
            sFileType = GetFileType(sPath)
            ' Only the three handled extensions continue. Anything else returns False with no
            ' message, because bLoadedFile is still False.
            If (sPath <> "") And FileExists(sPath, False) And _
                    (sFileType.Equals("txt", StringComparison.OrdinalIgnoreCase) Or sFileType.Equals("bgl", StringComparison.OrdinalIgnoreCase) Or _
                        sFileType.Equals("zip", StringComparison.OrdinalIgnoreCase)) Then

                ' The aircraft-file path is cleared until an aircraft list is actually filled; it
                ' is set again further down only when listAC ends up non-empty.
                sCurrentACFile = ""
                bAskConDupTitles = False

                'Ready ProgressBar (This will likely be re-set below)
                Dim sPath_1 As String = ""
                Dim sFile As String = ""
                ProgressBar.NewProgressBar_1(1, "", "File load")

                'Delete any existing aifp.cfg or airlinelogo.gif in the application folder using DeleteFile(...), which avoids exceptions
                DeleteFile(Application.StartupPath & "\aifp.cfg")
                DeleteFile(Application.StartupPath & "\airlinelogo.gif")

                If sFileType.Equals("bgl", StringComparison.OrdinalIgnoreCase) Then
                    ' A .bgl is processed only when the traffic-file check returns a positive
                    ' value. Otherwise nothing is read, yet the shared tail below still runs on
                    ' the untouched lists.
                    If Compiler.IsTrafficFile(sPath, False) > 0
                        sTrafficPath = sPath
                        sLastTrafficFile = sPath
                        ' bCurrentFile is passed as the reload flag, bNew as the aircraft-only
                        ' flag and bMergingFPs as the merge flag, in that order.
                        GetTrafficFile(sTrafficPath, listFP, listAC, listAP, listUsedACs, listUsedAPs, listReport, _
                                    bCurrentFile, bNew, bMergingFPs)

                        Call ParseFilePath(sPath, sPath_1, sFile, Nothing)
                        sLastTrafficFile_Dir = sPath_1

                        bLoadedBGLFile = True
                    End If
                Else
                    Dim sFile_1 As String

                    sUnzipFolder = Application.StartupPath & "\Unzip"
                    If sFileType.Equals("zip", StringComparison.OrdinalIgnoreCase) Then
                        ' The unzip folder is emptied first so files from an earlier archive
                        ' cannot be taken for this one's flight plan file.
                        DeleteFolder(sUnzipFolder, False)
                        ' An extraction result of zero or less counts as failure and aborts the
                        ' load.
                        If UnzipFile(sPath, sUnzipFolder, True) <= 0 Then
                            bAbort = True
                        Else
                            sLastZipFile = sPath
                            sLastZipFile_Dir = GetFileFolder(sLastZipFile)

                            ' The archive's logo and aifp.cfg are copied into the application
                            ' folder. If the config names an FS_Version, bFSX_Format follows it
                            ' and bLoadedBGLFile becomes True. That flag is passed later as
                            ' bVersionKnown to GetFlightPlanFile, which then skips its
                            ' day-encoding question.
                            If Not bNew
                                CopyFile(sUnzipFolder & "\logo.gif", Application.StartupPath & "\airlinelogo.gif", False)
                                CopyFile(sUnzipFolder & "\aifp.cfg", Application.StartupPath & "\aifp.cfg", False)

                                If ReadTextFile_List(Application.StartupPath & "\aifp.cfg", listWork) > 0
                                    sFSVersion = GetCfgItem(listWork, 0, "FS_Version")
                                    If sFSVersion <> ""
                                        bFSX_Format = sFSVersion.Equals("FSX", StringComparison.OrdinalIgnoreCase)
                                        bLoadedBGLFile = True
                                    End If
                                End If
                            End If

                            ' Only the top level of the unzip folder is searched, and the first
                            ' file whose name starts with "Flightplans" (any case) is used. Any
                            ' others are ignored.
                            sTextFilePath = ""
                            For Each sFile_1 In My.Computer.FileSystem.GetFiles(sUnzipFolder)
                                If GetLastPathElement(sFile_1).StartsWith("Flightplans", StringComparison.OrdinalIgnoreCase)
                                    sTextFilePath = sFile_1
                                    Exit For
                                End If
                            Next
                            If sTextFilePath = "" Then
                                MsgBox("Selected "".zip"" file does not contain TTools-formated flight plan data.")
                                bAbort = True
                            End If
                        End If
                    End If

                    If Not bAbort
                        sPath_1 = ""
                        sFile = ""
                        Call ParseFilePath(sTextFilePath, sPath_1, sFile, Nothing)

                        ' The part of the plan file name after "Flightplans" is used to name the
                        ' companion files, so that Flightplans_X.txt looks for Aircraft_X.txt,
                        ' Airports_X.txt and AIFPCfg_X.txt in the same folder.
                        sAircraftFile = UniquePartOfFilename(sTextFilePath, "Flightplans", True)

                        'Rely soley upon the file path of the flight plan file for determining the
                        '   related aircraft and airport files.  This allows a file to be loaded from a
                        '   subfolder to override one in the AIFP folder.
                        '   Also, superfluous files (appended with "(<#>)") inserted by Windows when there
                        '   is a name clash in the save are ignored
                        If bNew Then
                            sAircraftFilePath = sPath
                        ElseIf sAircraftFile <> ""
                            sAircraftFilePath = sPath_1 & "\Aircraft" & sAircraftFile
                            sAirportFilePath = sPath_1 & "\Airports" & sAircraftFile
                            sConfigFilePath = sPath_1 & "\AIFPCfg" & sAircraftFile
                        End If

                        ' A missing aircraft file blanks its path. When the user answers No, the
                        ' airport, plan and config paths are blanked too, so the concatenation
                        ' test below finds nothing to load. During a reload the prompt is skipped
                        ' and loading carries on without aircraft.
                        If Not FileExists(sAircraftFilePath, False) Then
                            sAircraftFilePath = ""
                            If bNew
                                MsgBox("Aircraft file not found")
                            ElseIf Not bCurrentFile Then
                                If MsgBox("Aircraft file not found. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No
                                    sAirportFilePath = ""
                                    sTextFilePath = ""
                                    sConfigFilePath = ""
                                End If
                            End If
                        End If

                        ' Same rule for the airport file. The empty-path guard keeps this test
                        ' from running when the aircraft prompt above already cleared everything.
                        If sAirportFilePath <> "" AndAlso Not FileExists(sAirportFilePath, False) Then
                            sAirportFilePath = ""
                            If Not bCurrentFile
                                If MsgBox("Airport file not found. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No
                                    sAircraftFilePath = ""
                                    sTextFilePath = ""
                                    sConfigFilePath = ""
                                End If
                            End If
                        End If

                        If sTextFilePath <> "" AndAlso Not FileExists(sTextFilePath, False) Then
                            MsgBox("Flight plan file not found.")
                            sTextFilePath = ""
                            sAircraftFilePath = ""
                            sTextFilePath = ""
                        End If

                        ' Goes on only if at least one of the three paths survived the checks
                        ' above.
                        If sAircraftFilePath & sAirportFilePath & sTextFilePath <> ""
                            ' The progress maximum is the aircraft file size, plus twice the
                            ' airport file size, plus the plan file size; each reader advances the
                            ' bar by line length. Example: 1,000 + 2×500 + 4,000 gives a bar of
                            ' 6,000.
                            lBGLFileLen = 0L
                            If sAircraftFilePath <> ""
                                lBGLFileLen += My.Computer.FileSystem.GetFileInfo(sAircraftFilePath).Length
                            End If
                            If sAirportFilePath <> ""
                                lBGLFileLen += 2 * My.Computer.FileSystem.GetFileInfo(sAirportFilePath).Length
                            End If
                            If sTextFilePath <> ""
                                lBGLFileLen += My.Computer.FileSystem.GetFileInfo(sTextFilePath).Length
                            End If

                            If bCurrentFile
                                sMsg = MSG_RELOAD
                            Else
                                sMsg = "Loading and Validating file(s)"
                            End If
                            ProgressBar.UpdateProgressBar_1(lBGLFileLen, -1, sMsg)

                            ' Aircraft go first and are sorted by reference number, because plan
                            ' parsing looks up cruise speeds by RefNo.
                            If sAircraftFilePath <> "" Then
                                GetAircraftFile(sAircraftFilePath, listAC)
                                listAC.Sort(New listAC.ACListItem.Compare_Refno)
                            End If

                            If sAirportFilePath <> "" And Not bAbort Then
                                If listReport.Count > 0 Then
                                    'Use zero-length entry as a place-holder in report list to indicate end of aircraft records
                                    listReport.Add("")
                                End If

                                ' Airports are loaded before plans and sorted by ICAO, because a
                                ' plan line with an omitted arrival time needs airport positions
                                ' to compute a default.
                                GetAirportFile(sAirportFilePath, listAP)
                                listAP.Sort(New listAP.APListItem.Compare_ICAO)
                            End If

                            If sTextFilePath <> "" And Not bAbort Then
                                ' bLoadedBGLFile is passed as bVersionKnown. It is True only when
                                ' the zip's config gave a version, and in that case the
                                ' day-encoding prompt is skipped.
                                GetFlightPlanFile(sTextFilePath, listFP, listAC, listAP, listUsedACs, listUsedAPs, listReport, _
                                                  bLoadedBGLFile)
                            End If

                            If Not bAbort Then
                                sLastTextFile = sTextFilePath
                                sLastTextFile_Dir = sPath_1
                                ' Save File Set writes back to the plan file of a fresh load.
                                If Not (bMergingFPs Or bNew) Then sCurrentFPFile = sTextFilePath
                                ' The companion config is read into listCfg only when the file
                                ' exists. A fresh load already cleared listCfg above, while a
                                ' merge keeps the held lines and appends these.
                                If sConfigFilePath <> "" AndAlso FileExists(sConfigFilePath, False)
                                    ReadTextFile_List(sConfigFilePath, listCfg)
                                End If
                            End If
                        End If
                    End If
                End If

                'Regardless of file type, if no overriding abort condition has been encountered...
                If Not bAbort
                    If listAC.Count > 0 Then
                        sCurrentACFile = sAircraftFilePath
                    End If

                    ' The aircraft-only mode never trims airports. The returned flag is what later
                    ' triggers the "unused airports" warning.
                    If Not bNew And listUsedAPs.Count > 0
                        bSaveUsedAPs = AIFP2.listAP.SaveUsedAPs(listAP, listUsedAPs, listReport, True)
                    Else
                        bSaveUsedAPs = False
                    End If
                End If

                ProgressBar.UpdateProgressBar_1(-1, -1, "Looking for missing aircraft and airports")

                'Since check was made above, always determine missing ACs and APs
                If listAC.Count = 0 Then
                    listMissingACs = Nothing
                End If
                ListMissingACsAndAPs(listAC, listAP, listUsedACs, listUsedAPs, listMissingACs, listMissingAPs)
                bLoadedFile = True

                If Not bAbort
                    If Not bNew
                        'Stuff to do only when reading flight plan file

                        'LoadFile(...) may add aircraft/airports to existing data, in which case there may already be
                        '   "aifp.cfg" in the application folder, which it should use by default unless there is one in the same folder
                        '   as sPath or the other FPs deliberately.  But if it has never been saved, then ensure that any
                        '   file that is already in the application folder is loaded into listCfg
                        If listCfg.Count = 0
                            ReadTextFile_List(Application.StartupPath & "\aifp.cfg", listCfg)
                        ElseIf listWork.Count > 0
                            If GetCfgItem(listWork, 0, "AIRLINE").Equals(GetCfgItem(listCfg, 0, "AIRLINE"), StringComparison.OrdinalIgnoreCase) And _
                                     GetCfgItem(listWork, 0, "CALLSIGN").Equals(GetCfgItem(listCfg, 0, "CALLSIGN"), StringComparison.OrdinalIgnoreCase) Then
                                ' AirLine/CallSign are the same last file loaded and newly loaded...should be OK without warning
                            Else
                                listCfg.Clear
                                DeleteFile(Application.StartupPath & "\airlinelogo.gif")
                            End If
                        End If
                        ' Both views are told of the new source and of the merge flag, and then
                        ' the path becomes the new last-loaded file for ReloadLastFile and for
                        ' this method's own abort fallback.
                        FPEditor.NewSourceFile(sPath, bMergingFPs)
                        Main_Panel.NewSourceFile(sPath, bMergingFPs)
                        sLastFileLoaded = sPath
                        sLastFileLoaded_Dir = GetFileFolder(sPath)
                    End If

                    'Find all aircraft paths and load into model=>path dictionary
                    AIFP2.listAC.FindPathsToACs(listAC_Main, fTargetFSVer)
                    Call FillMissingACsList

                    'Then, report other validation msgs
                    If Common.listMissingACs.Count > 0
                        listReport.Add("One or more aircraft used by these flight plans in not available on this system.")
                    End If

                    'Close progress bar
                    ProgressBar.CloseProgressBar_1()

                    'Any remaining warnings or errors:
                    If listReport.Count > 0
                        ' The unused-airport note goes into the report when one will be shown
                        ' anyway; otherwise it becomes a separate message box. bSuppressWarnings
                        ' silences it in both cases.
                        If bSaveUsedAPs And Not bSuppressWarnings Then listReport.Add(vbNewLine & "THIS FILE ALSO CONTAINS UNUSED AIRPORTS.")

                        OutputListMsg(listReport, "The file """ & GetLastPathElement(sPath) & """ contains the following observations/errors:", _
                                        "File Validation Report", listMissingACs, listMissingAPs, "")
                    Else
                        If bSaveUsedAPs And Not bSuppressWarnings Then MsgBox("This file contains unused airports; they have not been loaded.")
                    End If

                    ' Re-enables the duplicate-title question that was turned off while loading.
                    bAskConDupTitles = True

                Else
                    'On abort

                    'Close progress bar
                    ProgressBar.CloseProgressBar_1()

                    ' On abort, a different earlier file is reloaded silently into the same lists.
                    ' That inner call has sPath equal to sLastFileLoaded, so if it aborts too it
                    ' takes the clearing branch below; the fallback therefore nests only one level
                    ' deep.
                    If sPath <> sLastFileLoaded And sLastFileLoaded <> "" And Not bNew
                        ReloadLastFile(listFP, listAC, listAP, False)
                    Else
                        ' With nothing to fall back to, all lists, the application-folder config
                        ' and logo, and the last-file state are reset, and both views are told the
                        ' source is now empty.
                        listFP.Clear
                        listAC.Clear
                        listAP.Clear

                        DeleteFile(Application.StartupPath & "\aifp.cfg")
                        DeleteFile(Application.StartupPath & "\airlinelogo.gif")

                        FPEditor.NewSourceFile("", bMergingFPs)
                        Main_Panel.NewSourceFile("", False)

                        sLastFileLoaded = ""
                        sLastFileLoaded_Dir = ""
                        listCfg.Clear
                    End If
                End If
            End If

            Return bLoadedFile

        Catch ex As ObjectDisposedException
            'Just catch and do nothing (Presumably occurs when user clicks on the FS Validation Reports panel fast
            '   or more than once.)
        End Try

    End Function
#End Region

#Region "Methods Used Locally"
    Private Function GetTrafficFile(ByVal sTrafficPath As String, ByRef listFP As List(Of ListFP.FPListItem), _
                                    ByRef listAC As List(Of listAC.ACListItem), ByRef listAP As List(Of listAP.APListItem), _
                                     ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String), _
                                     ByRef listReport As List(Of String), ByRef bReload As Boolean, ByRef bACOnly As Boolean, _
                                     ByRef bMerge As Boolean) As Boolean
        Dim bLoadedBGL As Boolean = False
        Dim bFSX As Boolean
        Dim fp As New ListFP.FPListItem
        Dim iResult As Integer
        Dim ac As listAC.ACListItem
        Dim sPath As String = ""
        Dim sFile As String = ""
        Dim sMsg As String = ""
        Dim i, j, k As Integer
        Dim ex As Exception

        'Determine whether traffic file is in FSX- or FS9-format
        Call ParseFilePath(sTrafficPath, Nothing, sPath, sFile)
        ' The conversion question appears only when both the traffic-file check and the
        ' version-suffix check pass. When it is not asked, bFSX keeps its default of False. Cancel
        ' aborts the whole load, and Yes/No also sets the module-wide bFSX_Airports.
        If Compiler.IsTrafficFile(sTrafficPath, True) > 0 And CheckVerSuffix(sPath, False) = 1
            iResult = MsgBox("This FS9 file appears to have been converted for use with FSX using FP_FS9_FSX.  Do you want it treated accordingly?", MsgBoxStyle.YesNoCancel)
            bFSX = (iResult = MsgBoxResult.Yes)
            If iResult = MsgBoxResult.Cancel Then
                bAbort = True
                Return False
            Else
                bFSX_Airports = bFSX
            End If
        End If

        If Compiler.DecompileTrafficBGL(sTrafficPath, listAP, listAC, listFP, _
                                        bFSX) Then
            Try
                If bReload
                    sMsg = MSG_RELOAD
                Else
                    sMsg = "Validating traffic data"
                End If
                ' One progress unit is allotted per airport, aircraft and plan. Aircraft and plans
                ' advance it one step each below.
                ProgressBar.UpdateProgressBar_1(listAP.Count + listAC.Count + listFP.Count, -1, sMsg)

                'Validate the positions of all of the decompiled airports
                If Not bACOnly
                    listAP.Sort(New listAP.APListItem.Compare_ICAO)
                    For i = 0 To listAP.Count - 1
                        ' Positions are held in radians; multiplying by 180/π gives degrees, so
                        ' any latitude beyond ±90 or longitude beyond ±180 is reported.
                        If Math.Abs(listAP(i).Latitude * 57.29577951308232) > 90 Or Math.Abs(listAP(i).Longitude * 57.29577951308232) > 180 Then
                            ReportAPIssues(listReport, listAP(i), "Invalid position")
                        End If
                    Next
                End If

                'Since aircraft/airport lists are sorted by ICAO and since there are far more
                '   flight plans in a traffic file than in either of those list, error message generation
                '   should progress for these lists quicker than the flight plans.
                For j = 0 To listAC.Count - 1
                    sMsg = ""
                    ac = listAC(j)
                    ValidateAC(ac, sMsg)
                    If sMsg <> "" Then
                        ReportACIssues(listReport, ac.RefNo, sMsg)
                    End If

                    ' nHighestACRefNo is module-wide and only ever raised here, so it keeps the
                    ' largest reference number seen across merges.
                    If ac.RefNo > nHighestACRefNo
                        nHighestACRefNo = ac.RefNo
                    End If

                    ProgressBar.IncProgressBar_1(1)
                    If bAbort Then Exit For
                Next

                ' Airport duplicates matter only when a traffic file is merged into existing
                ' lists. Duplicate aircraft are checked on every load.
                If bMerge Then CheckForDuplicateAPs(listAP, listReport)
                'NOTE: Not likely a problem if a traffic file is merged with the same traffic file

                'Duplicate aircraft checked always
                CheckForDuplicateACs(listAC, listReport)

                'Validate flight plans last
                If Not (bAbort Or bACOnly)
                    For k = 0 To listFP.Count - 1
                        fp = listFP(k)

                        AIFP2.ListFP.AddFPItemToList(fp, listFP, listAC, listAP, k, listUsedACs, listUsedAPs, Nothing, False, k + 1, listReport, False)

                        'Indicate new progress
                        ProgressBar.IncProgressBar_1(1)
                        If bAbort Then Exit For
                    Next
                End If

                'On completion, set default paths as long as NOT aborting
                If Not bAbort Then
                    Call ParseFilePath(sTrafficPath, sLastTrafficFile_Dir, sFile, Nothing)
                    sCurrentTrafficFile = sTrafficPath
                    bLoadedBGL = True
                End If

            Catch ex
                MsgBox("Unable to process decompiled file-set." & vbNewLine & ex.Message)
                bAbort = True
            End Try
        End If

        Return bLoadedBGL
    End Function

    ''' <summary>
    ''' Reads a plan text file line by line into listFP through FPListItemFromFileLine and
    ''' AddFPItemToList. The first line decides the day-encoding scheme. Returns True only when the
    ''' shared report list is still empty afterwards, so entries added earlier by LoadFile also make
    ''' it return False.
    ''' </summary>
    Private Function GetFlightPlanFile(ByVal sPath As String, ByRef listFP As List(Of ListFP.FPListItem), _
                               ByRef listAC As List(Of listAC.ACListItem), ByRef listAP As List(Of listAP.APListItem), _
                               ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String), _
                               ByRef listReport As List(Of String), ByVal bVersionKnown As Boolean) As Boolean
        Dim bLoadedFile As Boolean = False
        Dim bFSX As Boolean
        Dim fp As New ListFP.FPListItem
        Dim i As Integer
        Dim listRaw As New List(Of String)
        Dim sLine As String

        bFSX = False
        If ReadTextFile_List(sPath, listRaw) > 0 Then
            Dim iResult As Integer
            Dim iLine As Integer = 0

            For i = 0 To listRaw.Count - 1
                sLine = listRaw.Item(i).Trim
                ' The first line is either a "//FSXDAYS=" header or plan data. A header sets bFSX
                ' from its TRUE/FALSE value and is then blanked so it is not parsed as a plan.
                ' SaveToFile always writes this header, so files saved here reload without a
                ' question.
                If i = 0
                    If sLine.StartsWith("//FSXDAYS=", StringComparison.OrdinalIgnoreCase)
                        bFSX = sLine.StartsWith("//FSXDAYS=TRUE", StringComparison.OrdinalIgnoreCase)
                        sLine = ""
                    ElseIf Not bVersionKnown
                        ' Without a header and without a version known from a zip config, the user
                        ' chooses: Yes means Sunday-based codes (bFSX False), No sets bFSX True,
                        ' and Cancel aborts the load.
                        iResult = MsgBox("Day-encoding scheme of """ & GetLastPathElement(sPath) & """ is not specified. Is day-encoding 0=Sunday, 1=Monday ... 6=Saturday? (i.e., for FS9)", MsgBoxStyle.YesNoCancel)
                        If iResult = MsgBoxResult.Cancel
                            bAbort = True
                            Exit For
                        End If
                        bFSX = (iResult = MsgBoxResult.No)
                    End If
                End If

                If sLine <> "" Then
                    ' iLine counts only non-blank lines, so report line numbers skip blank lines
                    ' and the blanked header.
                    iLine += 1
                    ' FPListItemFromFileLine assigns a new item to fp on every call, so the fp
                    ' variable here can be reused across lines without earlier plans being
                    ' overwritten.
                    If FPListItemFromFileLine(sLine, listReport, fp, listAC, listAP)
                        AIFP2.ListFP.AddFPItemToList(fp, listFP, listAC, listAP, _
                            -1, listUsedACs, listUsedAPs, Nothing, False, iLine, listReport, False)
                    End If

                    ' The day-code shift is applied to the item after it has been handed to
                    ' AddFPItemToList.
                    If bFSX Then
                        AIFP2.ListFP.ChangeDayCode(fp, 1)
                    End If
                End If
                ProgressBar.IncProgressBar_1(sLine.Length)

                If bAbort Then Exit For
            Next
        Else
            bAbort = True
        End If

        'On completion
        If Not bAbort
            ' Only a warning: the plans stay loaded, and the user must trim them before compiling.
            If listFP.Count > 65533
                MsgBox("This file set contains more than 65,533 flight plans - the internal limit for both FS9 and FSX.  Some flight plans must be removed in order to compile this file.")
            End If

            bLoadedFile = (listReport.Count = 0)
        End If

        Return bLoadedFile
    End Function

    ''' <summary>
    ''' Reads an aircraft text file, one AC# line per aircraft. Blank lines and lines starting with
    ''' ";" or "//" are skipped; the start test does not trim, so an indented comment is parsed.
    ''' Problems collect in a local report shown in its own dialog.
    ''' </summary>
    Private Function GetAircraftFile(ByVal sPath As String, ByRef listAC As List(Of listAC.ACListItem)) As Boolean
        Dim bLoadedFile As Boolean = False
        Dim listReport As New List(Of String)
        Dim ac As New listAC.ACListItem
        Dim listRaw As New List(Of String)
        Dim i As Integer
        Dim sLine As String

        If listAC IsNot Nothing AndAlso ReadTextFile_List(sPath, listRaw) > 0 Then
            ' Reading an aircraft file restarts the highest-reference tracking and the
            ' duplicate-title setting. A merge that goes through GetTrafficFile only ever raises
            ' nHighestACRefNo.
            nHighestACRefNo = 0
            bConDupTitles = False
            For i = 0 To listRaw.Count - 1
                sLine = listRaw.Item(i)
                If sLine.Trim <> "" AndAlso Not sLine.StartsWith(";") AndAlso Not sLine.StartsWith("//")
                    Dim sMsg As String = ""
                    ' A new item per line, because each item is kept in the list.
                    ac = New listAC.ACListItem
                    ' A line that fails to parse is reported and still added to the list, marked
                    ' invalid by ACListItemFromFileLine.
                    If Not ACListItemFromFileLine(sLine, ac, sMsg)
                        Call ReportACIssues(listReport, ac.RefNo, sMsg)
                    ElseIf ac.RefNo > nHighestACRefNo
                        nHighestACRefNo = ac.RefNo
                    End If
                    listAC.Add(ac)
                End If
                ProgressBar.IncProgressBar_1(sLine.Length)
                If bAbort Then Exit For
            Next

            If Not bAbort Then Call CheckForDuplicateACs(listAC, listReport)
        Else
            bAbort = True
        End If

        'On completion
        If Not bAbort
            'Only errors thus far are from duplicate reference numbers or titles
            OutputListMsg(listReport, "The file """ & GetLastPathElement(sPath) & """ contains the following observations/errors:", "Aircraft File Problem Report", _
                          Nothing, Nothing, "")

            bLoadedFile = (listReport.Count = 0)
        End If

        Return bLoadedFile
    End Function

    ''' <summary>
    ''' Reads an airport text file; each trimmed, non-comment line becomes an airport. It is
    ''' reported when it fails to parse or when PutAPItemInList returns a negative index.
    ''' Near-duplicates are removed afterwards and the report is shown in its own dialog.
    ''' </summary>
    Private Function GetAirportFile(ByVal sPath As String, ByRef listAP As List(Of listAP.APListItem)) As Boolean
        Dim bLoadedFile As Boolean = False
        Dim listReport As New List(Of String)
        Dim ap As New listAP.APListItem
        Dim listRaw As New List(Of String)
        Dim i As Integer
        Dim sLine As String

        If ReadTextFile_List(sPath, listRaw) > 0
            For i = 0 To listRaw.Count - 1
                Dim sMsg As String = ""
                sLine = listRaw.Item(i).Trim
                If sLine <> "" AndAlso Not sLine.StartsWith(";") AndAlso Not sLine.StartsWith("//")
                    ap = New listAP.APListItem
                    If Not APListItemFromFileLine(sLine, ap, sMsg) OrElse _
                       AIFP2.listAP.PutAPItemInList(listAP, ap, -1, False, False) < 0 _
                            Then Call ReportAPIssues(listReport, ap, sMsg)
                End If
                ProgressBar.IncProgressBar_1(sLine.Length)
                If bAbort Then Exit For
            Next
        Else
            bAbort = True
        End If

        'On completion
        If Not bAbort
            CheckForDuplicateAPs(listAP, listReport)
            OutputListMsg(listReport, "The file """ & GetLastPathElement(sPath) & """ contains the following observations/errors:" & _
                vbNewLine, "Airport File Problem Report", Nothing, Nothing, "")

            bLoadedFile = (listReport.Count = 0)
        End If

        Return bLoadedFile
    End Function

    ''' <summary>
    ''' Report line format, e.g. RefNo 12 with "cruise speed is 0." gives "AC#12 - cruise speed is
    ''' 0.".
    ''' </summary>
    Private Sub ReportACIssues(ByRef listReport As List(Of String), ByVal acRefno As Integer, ByRef sErrMsg As String)
        listReport.Add("AC#" & acRefno.ToString & " - " & sErrMsg)
    End Sub

    ''' <summary>
    ''' Report line format, e.g. "Airport EGLL - Invalid position".
    ''' </summary>
    Friend Sub ReportAPIssues(ByRef listReport As List(Of String), ByRef ap As listAP.APListItem, ByRef sErrMsg As String)
        listReport.Add("Airport " & ap.ICAO & " - " & sErrMsg)
    End Sub

    ''' <summary>
    ''' Checks the lists before a save or compile and asks whether to go on when there are problems.
    ''' It makes three passes, over plans, the aircraft they use and the airports they use, and
    ''' copies the gathered used lists into the caller's lists when they are supplied. fFSVer -1
    ''' means a plain save, and any other value means a compile for that version.
    ''' </summary>
    Public Function ValidateListsForSave(ByRef listFP As List(Of ListFP.FPListItem), ByRef listAC As List(Of listAC.ACListItem), _
                                         ByRef listAP As List(Of listAP.APListItem), ByRef listUsedACs_ As List(Of Integer), _
                                         ByRef listUsedAPs_ As List(Of String), _
                                         ByVal fFSVer As Integer) As Boolean
        Dim bReturn As Boolean
        Dim fp As ListFP.FPListItem
        Dim listUsedACs As New List(Of Integer)
        Dim listUsedAPs As New List(Of String)
        Dim sMsg As String
        Dim sMsgList As New List(Of String)
        Dim sIDNAP As New List(Of String)
        Dim ac As listAC.ACListItem
        Dim ap As listAP.APListItem
        Dim bUnsuitableAPs As Boolean = False
        Dim sAP As String

        'First validate all of the main flight plan list
        ProgressBar.NewProgressBar_1(listFP.Count + listAP.Count + listAC.Count, "Validating data", "List save")
        Dim iLine As Integer
        For iLine = 0 To listFP.Count - 1
            fp = listFP.Item(iLine)
            ' Valid is reset before validation so earlier results do not carry over. Plans with a
            ' RefNo of 0 or below (comment lines are stored with -1) are skipped, and their flag
            ' stays True.
            fp.Valid = True
            If fp.ACRefNo > 0
                sMsg = ""

                'Only validation message that shoudn't be repeated on each call is the 
                '   *first* airport
                ValidateFP(fp, listAC, listAP, fFSVer, iLine + 1, _
                           sMsgList, listUsedACs, listUsedAPs, True, True)

                bUnsuitableAPs = bUnsuitableAPs Or Not fp.Valid
            End If
            ProgressBar.IncProgressBar_1(1)
            If bAbort Then Exit For
        Next

        'Ensure that last-aircraft used in flight plan is on own line in report
        If sMsgList.Count > 0
            If sMsgList(sMsgList.Count - 1) <> "" Then
                sMsgList.Add("")
            End If
        End If

        'To ncoporate all flight plans, clear list of used aircraft *now*
        If listUsedACs_ IsNot Nothing Then listUsedACs_.Clear
        If listUsedAPs_ IsNot Nothing Then listUsedAPs_.Clear

        For Each i As Integer In listUsedACs
            If listUsedACs_ IsNot Nothing Then listUsedACs_.Add(i)

            'If aircraft can't be found in either aircraft.cfg or elsewhere on hard-disk()
            sMsg = ""
            ' Aircraft are looked up in Common.listAC_Main, not in the listAC argument. An empty
            ' path reports the aircraft as unavailable; a known path with zero cruise reports the
            ' speed.
            ac = AIFP2.listAC.GetACListItem_RefNo(Common.listAC_Main, i)
            If ac.Path <> "" Then
                If ac.Cruise = 0 Then
                    sMsg = " cruise speed is 0."
                End If
            Else
                sMsg = " is not available on this system."
            End If
            If sMsg <> "" Then
                sMsgList.Add("AC#" & i & sMsg)
            End If

            ProgressBar.IncProgressBar_1(1)
            If bAbort Then Exit For
        Next

        'Ensure that last-aircraft used in flight plan is on own line in report
        If sMsgList.Count > 0
            If sMsgList(sMsgList.Count - 1) <> "" Then
                sMsgList.Add("")
            End If
        End If

        For Each sAP In listUsedAPs
            If listUsedAPs_ IsNot Nothing Then listUsedAPs_.Add(sAP)
            ap = AIFP2.listAP.GetAPListItem_ICAO(listAP, sAP)
            If ap IsNot Nothing
                ' fFSVer 1 reads Flag_FSX and other values read Flag_FS9. A flag of at most one
                ' character that is not "*" puts the ICAO into the list named in the optional
                ' scenery warning.
                If fFSVer = 1
                    sMsg = ap.Flag_FSX
                Else
                    sMsg = ap.Flag_FS9
                End If
                If sMsg.Length <= 1 AndAlso sMsg <> "*"
                    MakeUniqueList_Str(sIDNAP, ap.ICAO)
                End If
                If Not ap.PositionKnown Then
                    sMsgList.Add("Airport """ & sAP & """ is not in ""AirportList.dat"" and no other positional information is available.")
                    bUnsuitableAPs = bUnsuitableAPs Or (fFSVer = 0) Or (fFSVer = 0)
                End If
            End If

            ProgressBar.IncProgressBar_1(1)
            If bAbort Then Exit For
        Next

        ProgressBar.CloseProgressBar_1()

        If Not bAbort
            If sMsgList.Count > 0
                OutputListMsg(sMsgList, "The lists contains the following errors/observations:", "Validation Report", Nothing, Nothing, "")
                sMsg = "The flight plans and/or other data contain errors"
                ' When unsuitable airports are found during a compile, the user is only told, and
                ' the function returns False because bReturn keeps its default. In every other
                ' case with messages, the Yes/No answer decides the result.
                If bUnsuitableAPs And fFSVer <> -1
                    MsgBox(sMsg & " that prevent them from being compiled.")
                Else
                    ' The airport list is appended only when bIDNonStockAPs is on and at least one
                    ' airport was flagged above.
                    If bIDNonStockAPs And sIDNAP.Count > 0
                        sMsg &= ".  As well, the following airports: " & UniqueListMsg(sIDNAP, False) & " may not exist in " &
                            MakeFSVerString(fFSVer) & " or may require scenery add-on(s) to be installed"
                    End If
                    sMsg &= ".  Do you wish to "
                    If fFSVer <> -1
                        sMsg &= "compile anyway?  (Some errors, if any, may result in unusual AI or ATC behaviour.)"
                    Else
                        sMsg &= "save anyway?"
                    End If
                    bReturn = (MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                End If

            Else
                bReturn = True
            End If
        Else
            bReturn = False
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Makes a save path follow the naming convention of its template, which the loader relies on
    ''' to find companion files. Returns the path unchanged, with the template and "_" put before
    ''' the file name, or "" on Cancel. The comparison ignores case.
    ''' </summary>
    Public Function CheckSaveFileName_Standard(ByVal sPath As String, ByVal sTemplate As String) As String
        Dim sHeader As String = ""
        Dim sFile As String = ""
        Dim sType As String
        Dim iResponse As Integer

        Call ParseFilePath(sPath, sHeader, sFile, Nothing)
        If Not sFile.StartsWith(sTemplate, StringComparison.OrdinalIgnoreCase)
            ' For plan files, saving under a non-standard name means the companions cannot be
            ' named from it. Answering Yes to "just the flight plan file" is turned into No so the
            ' path is kept. Answering No leads to the prepend question, where Cancel is possible.
            If sTemplate = "Flightplans"
                iResponse = MsgBox("Companion aircraft and airport files cannot be saved under this name.  " & _
                                    "Do you wish to save just the flight plan file?", MsgBoxStyle.YesNo)
                If iResponse = MsgBoxResult.No
                    iResponse = MsgBox("Prepend entered file name with """ & sTemplate & "_""?", MsgBoxStyle.YesNoCancel)
                ElseIf iResponse = MsgBoxResult.Yes
                    iResponse = MsgBoxResult.No
                End If
            Else
                If sTemplate = "Traffic"
                    sType = "compiled traffic"
                Else
                    sType = (sTemplate & "  ").Substring(1).Trim.ToLower & " text"
                End If
                iResponse = MsgBox("By convention, " & sType & " files have names begining with """ & _
                    sTemplate & """.  Do you wish this name to be prepended?", MsgBoxStyle.YesNoCancel)
            End If

            If iResponse = MsgBoxResult.Cancel
                sPath = ""
            ElseIf iResponse = MsgBoxResult.Yes
                ' ParseFilePath gives the folder part without a trailing separator, so one is
                ' added before joining; an empty folder yields a bare "Template_name".
                If sHeader <> ""
                    sHeader &= "\"
                End If
                sPath = sHeader & sTemplate & "_" & sFile
            End If
        End If

        Return sPath
    End Function

    ''' <summary>
    ''' Saves the main plan set (plans, the airports they use and the config) plus the aircraft
    ''' file, or only the aircraft file when bACOnly is set. sPath_Select is blanked on any write
    ''' failure, and each later step checks it. Returns the aircraft path in aircraft-only mode, the
    ''' plan path after a successful set save, and "" otherwise.
    ''' </summary>
    Friend Function SaveToFile(ByVal sCurrentFile As String, ByVal bSaveAs As Boolean, _
                       ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String), ByVal bACOnly As Boolean) As String
        Dim listAC_Selected As List(Of Integer)
        Dim listText As New List(Of String)
        Dim sPath As String
        Dim sPath_AC As String = ""
        Dim sPath_AP As String = ""
        Dim sPath_Cfg As String = ""
        Dim sPath_Text As String = ""
        Dim sBasePath As String = ""
        Dim sExtPath As String = ""
        Dim sMsg As String
        Dim fp As ListFP.FPListItem
        Dim ap As listAP.APListItem
        Dim ac As listAC.ACListItem
        Dim iIndex As Integer
        Dim i As Integer
        Dim bSaveUnusedACs As Boolean
        Dim sPath_Select As String

        sMsg = IIf(bACOnly, "Aircraft", "Flightplans").ToString

        If bSaveAs
            sPath_Select = GetFileForSave(sLastTextFile_Dir, True, "", sMsg, "txt", True, Nothing, "Specify Text File to Save")
        Else
            sPath_Select = sCurrentFile
        End If

        If sPath_Select <> "" Then
            If bACOnly
                sPath_AC = sPath_Select
            Else
                'Flight plans processing:

                'If aircraft/airport also to be saved, it is assumed that they are to share the same name
                '   as the flight plan file, only with a patch (e.g., "Aircraft_<XXX>.txt")
                sPath_Text = sPath_Select
                sExtPath = ""
                sBasePath = ""
                Call ParseFilePath(sPath_Text, sBasePath, sExtPath, Nothing)
                ' Companion names reuse the plan file's part after "Flightplans"; when that part
                ' is empty, no airport, aircraft or config file is written for the set.
                sPath = UniquePartOfFilename(sPath_Text, sMsg, True)
                If Not sPath = ""
                    sPath_AC = sBasePath & "\Aircraft" & sPath
                    sPath_AP = sBasePath & "\Airports" & sPath
                    sPath_Cfg = sBasePath & "\AIFPCfg" & sPath
                End If

                If sPath_Text <> ""
                    ' The header marks the file's day codes as not FSX-style, so GetFlightPlanFile
                    ' reads them without asking. Times are written in UTC with ETA days.
                    listText.Add("//FSXDAYS=FALSE")
                    For Each fp In listFP_Main
                        listText.Add(FPListItemToFileLine(fp, True, True))
                    Next
                    If WriteTextFile_List(sPath_Text, listText) And Not bAbort
                        Common.bFPListChanged = False
                        Application.DoEvents

                        If sPath_AP <> ""
                            listText.Clear
                            For Each ap In listAP_Main
                                If listUsedAPs IsNot Nothing
                                    ' BinarySearch needs listUsedAPs sorted by the same
                                    ' AsciiCompare order. A miss is still accepted when the
                                    ' element at the insertion point equals the ICAO ignoring
                                    ' case. With no used list, iIndex is forced positive so every
                                    ' airport is written.
                                    iIndex = listUsedAPs.BinarySearch(ap.ICAO, New Utilities.AsciiCompare)
                                    If iIndex < 0 AndAlso -iIndex - 1 < listUsedAPs.Count AndAlso listUsedAPs.Item(-iIndex - 1).Equals(ap.ICAO, StringComparison.OrdinalIgnoreCase)
                                        'Always save airports used in FP if the ICAO has a corresponding destination
                                        iIndex = -iIndex - 1
                                    End If
                                Else
                                    iIndex = 1
                                End If

                                If iIndex >= 0
                                    listText.Add(APListItemToFileLine(ap))
                                End If
                            Next
                            If WriteTextFile_List(sPath_AP, listText) And Not bAbort
                                Application.DoEvents

                                ' The config is written only when listCfg holds lines; a failed
                                ' write blanks sPath_Select and so stops the aircraft save.
                                If listCfg.Count > 0
                                    If Not WriteTextFile_List(sPath_Cfg, listCfg) Then sPath_Select = ""
                                End If
                            Else
                                sPath_Select = ""
                            End If
                        End If
                    Else
                        sPath_Select = ""
                    End If
                End If
            End If

            If sPath_Select <> "" AndAlso sPath_AC <> ""
                ' The question is asked only when fewer aircraft are used than held. When no used
                ' list is given, every aircraft is saved without asking.
                If listUsedACs IsNot Nothing AndAlso listUsedACs.Count < listAC_Main.Count
                    bSaveUnusedACs = (MsgBox("Unused aircraft in Aircraft List.  Do you wish to save them?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                Else
                    bSaveUnusedACs = True
                End If

                'Create a sorted list of reference numbers to save
                listAC_Selected = New List(Of Integer)
                For Each ac In listAC_Main
                    ' AndAlso binds tighter than OrElse, so this reads "save unused, or (list
                    ' given and RefNo found)". The default BinarySearch requires listUsedACs in
                    ' ascending order.
                    If bSaveUnusedACs OrElse listUsedACs IsNot Nothing AndAlso listUsedACs.BinarySearch(ac.RefNo) >= 0
                        listAC_Selected.Add(ac.RefNo)
                    End If
                Next
                listAC_Selected.Sort

                listText.Clear
                ' Writes aircraft in ascending RefNo order by finding the first list item with
                ' each selected number.
                For Each i In listAC_Selected
                    For iIndex = 0 To listAC_Main.Count - 1
                        If listAC_Main.Item(iIndex).RefNo = i
                            listText.Add(ACListItemToFileLine(listAC_Main.Item(iIndex)))
                            Exit For
                        End If
                    Next
                Next

                If WriteTextFile_List(sPath_AC, listText) And Not bAbort
                    Common.bACListChanged = False

                    Call ParseFilePath(sPath_AC, sLastACDir, Nothing, Nothing)
                Else
                    sPath_Select = ""
                End If
            End If
        End If

        If bACOnly
            Return sPath_AC
        ElseIf sPath_Select <> ""
            MessageBox_NonModal.MsgBox_NonModal("File-set saved", 0, 2000, False)
            Return sPath_Text
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Parses one plan line into a new item assigned to fp. The layout is
    ''' "AC#n,reg,level%,repeat,IFR|VFR" followed by six fields per leg: dep, arr, alt, F|R, flight
    ''' number, destination. Bad fields are replaced by sentinels and reported, yet the line still
    ''' returns True. Only an omitted arrival time that cannot be computed returns False. Comment
    ''' lines become items with RefNo -1, and other lines return False.
    ''' </summary>
    Friend Function FPListItemFromFileLine(ByRef sFP As String, ByRef listReport As List(Of String), _
                                           ByRef fp As ListFP.FPListItem, ByRef listAC As List(Of listAC.ACListItem), _
                                           ByRef listAP As List(Of listAP.APListItem)) As Boolean
        ' Parallel tables: a repeat written in hours is matched in iRepeatHours and its minutes
        ' taken from the same slot, e.g. "2" becomes 120 and "24" becomes 1440.
        Dim iRepeatMinutes(6) As Integer
        iRepeatMinutes(0) = 60
        iRepeatMinutes(1) = 120
        iRepeatMinutes(2) = 240
        iRepeatMinutes(3) = 360
        iRepeatMinutes(4) = 480
        iRepeatMinutes(5) = 720
        iRepeatMinutes(6) = 1440
        Dim iRepeatHours(6) As Integer
        iRepeatHours(0) = 1
        iRepeatHours(1) = 2
        iRepeatHours(2) = 4
        iRepeatHours(3) = 6
        iRepeatHours(4) = 8
        iRepeatHours(5) = 12
        iRepeatHours(6) = 24
        Dim bInvalid As Boolean
        Dim listEntries(10) As String
        Dim sErr As String = ""
        Dim bOkay As Boolean = False
        Dim bWrappedDep As Boolean = False
        Dim bLoadedFP As Boolean
        Dim iIndex, iCount As Integer
        Dim leg As ListFP.FPListItem.Leg
        Dim iRepeat, j, k As Integer
        Dim sDep, sDest, sArr, sLegMsg As String
        Dim dDepLat, dDepLon, dArrLat, dArrLon As Double
        Dim ex As Exception

        bLoadedFP = False
        fp.Valid = True
        fp = New ListFP.FPListItem
        If sFP.StartsWith("AC#", StringComparison.OrdinalIgnoreCase)
            Try
                sLegMsg = ""
                listEntries = Split(sFP, ",")
                iCount = listEntries.GetUpperBound(0)
                ' Split gives five header fields plus six per leg, so the upper bound must be at
                ' least 10 and (bound − 4) a multiple of 6. One leg gives bound 10 and (10 − 4)
                ' mod 6 = 0; two legs give bound 16 and 12 mod 6 = 0; bound 12 fails.
                If iCount >= 10 And (((iCount - 5 + 1) Mod 6) = 0)
                    sArr = (listEntries(0) & " ").Substring(3).Trim
                    fp.ACRefNo = MakeInt(sArr, "Flight plan Ref. No.")
                    ' The number must read back as exactly the same text, so "12" passes but "012"
                    ' or "12a" gives -1 and marks the line invalid.
                    If Not fp.ACRefNo.ToString.Equals(sArr)
                        fp.ACRefNo = -1
                        bInvalid = True
                    End If
                    fp.ACReg = listEntries(1).Trim
                    If fp.ACReg = "0"
                        fp.ACReg = ""
                    End If

                    sArr = listEntries(2).Trim
                    fp.Level = MakeInt(sArr, "Flight plan Activity Level")
                    ' The level must be written with a percent sign: "50%" passes, while "50"
                    ' fails and becomes -1.
                    If Not (CStr(fp.Level) & "%").ToString.Equals(sArr)
                        fp.Level = -1
                        bInvalid = True
                    End If

                    ' Any "W" in the field means weekly; otherwise a value outside the hour table,
                    ' e.g. 3, runs the loop past its end so iIndex is 7 and Repeat becomes -1.
                    If listEntries(3).IndexOf("W", StringComparison.OrdinalIgnoreCase) >= 0
                        fp.Repeat = 10080   'Weekly repeat: 7 days x 24 Hr x 60 minutes = 10080 minutes
                    Else
                        iRepeat = MakeInt(listEntries(3).Trim, "Flight plan Repeat")
                        For iIndex = 0 To UBound(iRepeatHours)
                            If iRepeat = iRepeatHours(iIndex)
                                fp.Repeat = iRepeatMinutes(iIndex)
                                Exit For
                            End If
                        Next
                        If iIndex > UBound(iRepeatHours)
                            fp.Repeat = -1
                            bInvalid = True
                        End If
                    End If

                    sArr = listEntries(4).Trim
                    If sArr.Equals("IFR", StringComparison.OrdinalIgnoreCase)
                        fp.IFR = 1
                    ElseIf sArr.Equals("VFR", StringComparison.OrdinalIgnoreCase)
                        fp.IFR = 0
                    Else
                        fp.IFR = -1
                        bInvalid = True
                    End If

                    'Setup for first leg
                    'Initialize departure airport from last entry (which is always the 
                    '   arrival airport for the last leg of the FP)
                    '   -- This ensures that the first leg of FPs aligned to midnight has the correct departure airport)
                    sDep = listEntries(iCount)
                    k = 0
                    For j = 5 To iCount - 1 Step 6
                        sLegMsg = vbNewLine & "Leg " & (k + 1).ToString("00") & ": "
                        leg = New ListFP.FPListItem.Leg

                        sDest = listEntries(j + 5).Trim.ToUpper
                        leg.Dest_ICAO = sDest

                        'Check validity of departure times, arrival times,
                        '   altitudes and flight numbers
                        'First check that a departure time is specified
                        sArr = listEntries(j + 0).Trim
                        If sArr = ""
                            leg.DepTime = -2500
                            bInvalid = True
                        ElseIf ValidateDayTime(sArr, False) <> ""
                            leg.DepTime = Time_and_TimeZones.TimeValue(sArr, fp.Repeat)
                        Else
                            leg.DepTime = -2500
                            bInvalid = True
                        End If

                        'Then validate that both the ETA and TNG fields are consistent
                        '   with each other
                        sArr = listEntries(j + 1).Trim
                        ' A leading "@" is dropped and a "TNG" anywhere in the field is cut out
                        ' and recorded as a touch-and-go flag, leaving just the time to parse.
                        If sArr.StartsWith("@", StringComparison.OrdinalIgnoreCase)
                            sArr = (sArr & " ").Substring(1).Trim
                        End If
                        iIndex = sArr.IndexOf("TNG", StringComparison.OrdinalIgnoreCase)
                        If iIndex >= 0
                            leg.TNG = True
                            sArr = sArr.Substring(0, iIndex) & sArr.Substring(iIndex + 3)
                        End If
                        ' An omitted arrival is derived from the aircraft's cruise speed and the
                        ' two airports' positions. This is why aircraft and airports must be
                        ' loaded before plans. If either is missing, the message goes into sErr,
                        ' which makes the line return False.
                        If sArr = ""
                            'If ETA has been omitted, set it to the fastest reasonable possible time for the
                            '   aircraft based on its cruise speed and GC distance
                            iIndex = AIFP2.listAC.GetACListItem_RefNo(listAC, fp.ACRefNo).Cruise
                            If iIndex > 0 AndAlso AIFP2.listAP.GetAPPosition(listAP, sDep, dDepLat, dDepLon) AndAlso _
                                AIFP2.listAP.GetAPPosition(listAP, sDest, dArrLat, dArrLon) Then
                                leg.Duration = CalcDDE_Direct(dDepLat, dDepLon, dArrLat, dArrLon, iIndex, leg.DepTime).Duration
                                leg.ArrTime = leg.DepTime + leg.Duration
                            Else
                                leg.ArrTime = -2500
                                sErr &= sLegMsg & "Insufficient information to calculate default ETA"
                            End If
                        ElseIf ValidateDayTime(sArr, False) <> ""
                            leg.ArrTime = Time_and_TimeZones.TimeValue(sArr, fp.Repeat)

                            ' Times are in minutes, like Repeat. An arrival past the repeat period
                            ' is pulled back by one period and flagged, e.g. 1500 in a 1440 plan
                            ' becomes 60 with the wrap note reported.
                            If leg.ArrTime > fp.Repeat
                                leg.ArrTime -= fp.Repeat
                                If leg.ArrTime < fp.Repeat Then bWrappedDep = True
                            End If
                            leg.Duration = leg.ArrTime - leg.DepTime
                            ' A zero or negative duration crosses the period boundary. Example:
                            ' departure 1380 and arrival 60 in a 1440 plan give −1320 + 1440 =
                            ' 120. In a weekly plan an arrival without "/" adds one day rather
                            ' than one week.
                            If leg.Duration <= 0
                                If fp.Repeat <= 1440 OrElse sArr.IndexOf("/") >= 0
                                    iIndex = fp.Repeat
                                Else
                                    iIndex = 1440
                                End If
                                leg.Duration += iIndex
                            End If
                        Else
                            leg.ArrTime = -2500
                            bInvalid = True
                        End If

                        sArr = listEntries(j + 2).Trim
                        leg.Alt = MakeInt(sArr, "Flight plan Altitude")
                        ' EndsWith accepts zero-padded values, matching the writer's padding:
                        ' "035" parses to 35 and passes, while text that does not end in the
                        ' parsed digits gives -1000.
                        If Not sArr.EndsWith(leg.Alt.ToString)
                            'Altitude not an integer
                            leg.Alt = -1000
                            bInvalid = True
                        End If

                        sArr = listEntries(j + 3).Trim
                        If sArr.Equals("F", StringComparison.OrdinalIgnoreCase)
                            leg.UseFN = 1
                        ElseIf sArr.Equals("R", StringComparison.OrdinalIgnoreCase)
                            'Use plane-derived Flight Number (OK when default value of 0 assigned after validation of FP)
                            leg.UseFN = 0
                        Else
                            leg.UseFN = -1
                            bInvalid = True
                        End If

                        sArr = listEntries(j + 4).Trim
                        If sArr <> ""
                            leg.FN = MakeInt(sArr, "Flight plan Flight No.")
                            ' Same padded-number test as altitude, so "0042" is accepted as 42; an
                            ' empty field gives the default number 0.
                            If Not sArr.EndsWith(leg.FN.ToString)
                                'Flight No. not an integer
                                leg.FN = -1
                                bInvalid = True
                            End If
                        Else
                            'Assign default flight number
                            leg.FN = 0
                        End If

                        'Flight leg created and satisfies minimal cirteria
                        fp.Legs.Add(leg)

                        'Initialize next leg's departure from arrival airport
                        '   of this leg
                        sDep = sDest
                        k += 1
                    Next

                    If bInvalid
                        listReport.Add(sErr & vbNewLine & vbNewLine & "Invalid field(s) may have been replaced to avoid other difficulties.  Please refer to the text file to determine the original contents")
                    End If

                Else
                    listReport.Add("Format is invalid. It was not possible to validate this flight plan")
                End If

                bLoadedFP = (sErr = "")
                fp.Valid = bLoadedFP
                If bWrappedDep
                    listReport.Add("One or more sub-24 Hr arrival times were ""wrapped"" so as to be valid for the specified repeat period.")
                End If

            Catch ex
                MsgBox("This flight plan contains invalid information." & vbNewLine & ex.Message)
                fp.Valid = False
                bOkay = False
                Return bOkay
            End Try

        ElseIf sFP.StartsWith("//") Or sFP.StartsWith(";")
            ' Comment lines are kept as items with RefNo -1 and the whole text in ACReg, so
            ' FPListItemToFileLine writes them back unchanged.
            fp.ACRefNo = -1
            fp.ACReg = sFP
            bLoadedFP = True
        End If

        Return bLoadedFP

    End Function

    ''' <summary>
    ''' Parses "AC#ref,cruise,title" into a new item assigned to ac. At least three fields are
    ''' required. Fields after the second are joined back without separators, trimmed, and stripped
    ''' of one pair of surrounding quotes. On failure ac is left as passed, its Valid is cleared and
    ''' the message is appended to sMsg.
    ''' </summary>
    Friend Function ACListItemFromFileLine(ByRef sAC As String, ByRef ac As listAC.ACListItem, ByRef sMsg As String) As Boolean
        Dim sInvalidMsg As String = ""
        Dim sArr() As String
        Dim iCount As Integer

        sArr = Split(sAC, ",")
        iCount = sArr.GetUpperBound(0)
        If sArr(0).StartsWith("AC#", StringComparison.OrdinalIgnoreCase) AndAlso (iCount >= 2)
            ac = New listAC.ACListItem
            ac.RefNo = MakeInt((sArr(0) & " ").Substring(3).Trim, "Aircraft Ref. No.")
            ac.Cruise = MakeInt(sArr(1).Trim, "AircraftCfg Cruise Speed")
            For i As Integer = 2 To iCount
                ac.Title &= sArr(i)
            Next
            ac.Title = ac.Title.Trim
            If ac.Title.StartsWith("""")
                ac.Title = (ac.Title & " ").Substring(1).Trim

                If ac.Title.EndsWith("""")
                    ac.Title = ac.Title.Substring(0, ac.Title.Length - 1)
                End If
            End If
        Else
            sInvalidMsg = "Invalid in a TTools-format aircraft file"
        End If
        ac.Valid = (sInvalidMsg = "")
        sMsg &= sInvalidMsg

        Return (sInvalidMsg = "")

    End Function

    ''' <summary>
    ''' Parses "ICAO,lat,lon,elev" into ap. Text after "//" or ";" is cut off first, so trailing
    ''' notes are allowed. Exactly four fields are required. A line that is blank after cutting sets
    ''' no fields and returns True.
    ''' </summary>
    Friend Function APListItemFromFileLine(ByVal sAP As String, ByRef ap As listAP.APListItem, _
                                           ByRef sMsg As String) As Boolean
        Dim sInvalidMsg As String = ""
        Dim i As Integer
        Dim sArr() As String


        'Airports iFiles sometimes come in with text annotation such as in
        '   NORDO.txt.
        'Remove comments of any type with this function
        i = sAP.IndexOf("//")
        If i >= 0
            sAP = sAP.Substring(0, i)
        End If
        i = sAP.IndexOf(";")
        If i >= 0
            sAP = sAP.Substring(0, i)
        End If

        'Then build the list entry
        If sAP.Trim <> ""
            sArr = Split(sAP, ",")
            If sArr.GetUpperBound(0) = 3
                ap.ICAO = sArr(0).Trim
                ap.Latitude = DDMMmmToRadians(sArr(1).Trim.Replace(",", "."))
                ap.Longitude = DDMMmmToRadians(sArr(2).Trim.Replace(",", "."))
                ' Elevation is divided by 3.28 here and multiplied by 3.28 in
                ' APListItemToFileLine, so the two round-trip.
                ap.Elevation = (Val(sArr(3).Trim.Replace(",", "."))) / 3.28
                ap.PositionKnown = True

                If Math.Abs(ap.Latitude * 57.29577951308232) > 90 Or Math.Abs(ap.Longitude * 57.29577951308232) > 180 Then
                    sInvalidMsg = "Invalid position"
                End If
            Else
                sInvalidMsg = "Incorrect number of data fields"
            End If
        End If
        ap.Valid = (sInvalidMsg = "")
        If sMsg IsNot Nothing Then sMsg = sMsg & sInvalidMsg

        Return (sInvalidMsg = "")

    End Function

    ''' <summary>
    ''' Writes a plan in the layout FPListItemFromFileLine reads. Example: RefNo 5, level 50 and
    ''' repeat 120 start "AC#5,&lt;reg&gt;,50%,2Hr,IFR", and each leg appends
    ''' ",dep,arr,alt,F|R,FN,ICAO". An IFR value below zero writes no rule text, and an item with
    ''' RefNo below zero writes its ACReg text as the whole line.
    ''' </summary>
    Friend Function FPListItemToFileLine(ByRef fp As ListFP.FPListItem, _
                                          ByVal bUTCTimes As Boolean, ByVal bETADays As Boolean) As String
        Dim bLongLeg As Boolean
        Dim leg As ListFP.FPListItem.Leg
        Dim iLegCount, iArrTime, iStartUTCOffset, iEndUTCOffset As Integer
        Dim sTNG, sArr, sDep, sLine, sUTC As String

        If fp IsNot Nothing
            If fp.ACRefNo >= 0
                'Header information (aircraft, registration, activity level, repeat period and flight rules)
                'Always write date/time in UTC times
                sUTC = ""
                sLine = "AC#" & fp.ACRefNo.ToString & "," & fp.ACReg & "," & fp.Level.ToString & "%,"
                Select Case fp.Repeat
                    ' 10080 minutes is written as "Week" and enables day-qualified times; every
                    ' other repeat is written in whole hours, e.g. 720 becomes "12Hr".
                    Case 10080  'Weekly repeat only
                        sLine &= "Week,"
                        bLongLeg = True

                    Case Else
                        sLine &= (fp.Repeat \ 60).ToString & "Hr,"
                        bLongLeg = False
                End Select
                If fp.IFR > 0
                    sLine &= "IFR"
                ElseIf fp.IFR = 0
                    sLine &= "VFR"
                End If

                'Encode legs
                iLegCount = fp.Legs.Count
                If iLegCount >= 1
                    ' Departure offsets start from the last leg's destination, mirroring the
                    ' reader's closed-loop rule. After each leg they move to that leg's
                    ' destination.
                    sDep = fp.Legs.Item(iLegCount - 1).Dest_ICAO
                    iStartUTCOffset = fp.Legs.Item(iLegCount - 1).Dest_UTCOffset_Std
                    iEndUTCOffset = fp.Legs.Item(iLegCount - 1).Dest_UTCOffset_Sum
                    For iLeg As Integer = 0 To fp.Legs.Count - 1
                        leg = fp.Legs.Item(iLeg)
                        sArr = leg.Dest_ICAO
                        If sArr <> ""
                            If leg.TNG
                                sTNG = "TNG"
                            Else
                                sTNG = ""
                            End If

                            ' A -2500 departure is replaced with 0 and a quarter-period duration,
                            ' so the line still has valid times.
                            If leg.DepTime = -2500
                                'This shouldn't be possible in a saved FP, but best to have dummy values
                                leg.DepTime = 0
                                leg.Duration = fp.Repeat \ 4
                            End If
                            iArrTime = leg.DepTime + leg.Duration
                            If iArrTime >= fp.Repeat
                                iArrTime -= fp.Repeat
                            End If
                            ' With UTC times all offsets are zero; otherwise departures use the
                            ' previous destination's standard and summer offsets, and arrivals use
                            ' this leg's.
                            If bUTCTimes
                                sLine &= "," & Time_and_TimeZones.FormatTime(leg.DepTime, 0, 0, 0, fp.Repeat, bLongLeg, 0, 0) & "," & _
                                         sTNG & Time_and_TimeZones.FormatTime(leg.DepTime + leg.Duration, 0, 0, 0, fp.Repeat, bLongLeg And bETADays, 0, 0)
                            Else
                                sLine &= "," & Time_and_TimeZones.FormatTime(leg.DepTime, 0, iStartUTCOffset, iEndUTCOffset, fp.Repeat, bLongLeg, 0, 0) & "," & _
                                         sTNG & Time_and_TimeZones.FormatTime(leg.DepTime + leg.Duration, 0, leg.Dest_UTCOffset_Std, leg.Dest_UTCOffset_Sum, fp.Repeat, bLongLeg And bETADays, 0, 0)
                            End If


                            sUTC = ""
                            If leg.UseFN > 0
                                sUTC = "F"
                            ElseIf leg.UseFN = 0
                                sUTC = "R"
                            End If
                            ' A -1 flight number is written as 0. Altitude is padded to 3 digits
                            ' and the number to 4, which the reader's EndsWith checks accept.
                            If leg.FN = -1
                                leg.FN = 0
                            End If
                            sLine &= "," & leg.Alt.ToString.PadLeft(3, "0"c) & "," & _
                                        sUTC & "," & leg.FN.ToString.PadLeft(4, "0"c) & "," & _
                                        leg.Dest_ICAO
                        End If

                        'Setup for next leg
                        sDep = sArr
                        iStartUTCOffset = leg.Dest_UTCOffset_Std
                        iEndUTCOffset = leg.Dest_UTCOffset_Sum
                    Next
                End If
            Else
                'Comment lines, which are held in the registration field
                sLine = fp.ACReg
            End If
        Else
            sLine = ""
        End If

        Return sLine

    End Function

    ''' <summary>
    ''' Writes "AC#ref,cruise,"title""; a RefNo of 0 or below gives an empty line.
    ''' </summary>
    Friend Function ACListItemToFileLine(ByVal ac As listAC.ACListItem) As String
        If ac.RefNo > 0
            Return "AC#" & ac.RefNo.ToString & "," & ac.Cruise.ToString & ",""" & ac.Title & """"
        Else
            Return ""
        End If
    End Function

    Friend Function APListItemToFileLine(ByVal ap As listAP.APListItem) As String

        ' Coordinates are written in DDMMmm form with any comma turned into a period, and
        ' elevation is written with no decimals.
        Return ap.ICAO & "," & RadiansToDDMMmm(ap.Latitude, True).Replace(",", ".") & "," & _
            RadiansToDDMMmm(ap.Longitude, False).Replace(",", ".") & "," & (ap.Elevation * 3.28).ToString("####0.")
    End Function

    ''' <summary>
    ''' Rewrites the first line of a plan file as the day-encoding header, replacing an existing
    ''' header rather than adding a second. Example: "//FSXDAYS=FALSE" followed by CRLF has its
    ''' newline at index 15, so the kept text starts at 17. True.ToString.ToUpper gives "TRUE".
    ''' </summary>
    Private Sub FSXDaysHeader(ByVal sFile As String, ByVal bFSXDays As Boolean)
        If FileExists(sFile, False)
            Dim i As Integer
            Dim sTxt As String

            sTxt = My.Computer.FileSystem.ReadAllText(sFile, System.Text.Encoding.ASCII)
            i = 0
            If sTxt.StartsWith("//FSXDAYS=", StringComparison.OrdinalIgnoreCase)
                i = (sTxt & vbNewLine).IndexOf(vbNewLine) + 2
            End If
            sTxt = "//FSXDAYS=" & bFSXDays.ToString.ToUpper & vbNewLine & _
                            sTxt.Substring(i)
            My.Computer.FileSystem.WriteAllText(sFile, sTxt, False, System.Text.Encoding.ASCII)
        End If

    End Sub


    ''' <summary>
    ''' After sorting by ICAO, equal codes are adjacent. Walking backwards lets RemoveAt run without
    ''' shifting the items still to be compared. Equal codes (case-sensitive) under 10 apart by
    ''' CoarseDistance drop the earlier copy; farther pairs stay and are reported.
    ''' </summary>
    Private Sub CheckForDuplicateAPs(ByRef listAP As List(Of listAP.APListItem), ByRef listReport As List(Of String))
        Dim ap1 As listAP.APListItem
        Dim ap2 As listAP.APListItem
        Dim iIndex As Integer

        'When duplicate airports are found that are less than 10 nm apart remove
        '   one of them.
        'List reports if any dupicate actually occur.
        listAP.Sort(New listAP.APListItem.Compare_ICAO)
        For iIndex = listAP.Count - 2 To 0 Step -1
            ap1 = listAP.Item(iIndex)
            ap2 = listAP.Item(iIndex + 1)
            If ap1.ICAO.Equals(ap2.ICAO)
                If CoarseDistance(ap1.Latitude, ap1.Longitude, ap2.Latitude, ap2.Longitude) < 10
                    listAP.RemoveAt(iIndex)
                Else
                    listReport.Add("Airport """ & ap1.ICAO & """ duplicated (More than 10nm apart).")
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' First removes exact duplicates, meaning the same RefNo with a title equal ignoring case,
    ''' from the RefNo-sorted list. It then reports any RefNo still shared and any title used under
    ''' different numbers.
    ''' </summary>
    Private Sub CheckForDuplicateACs(ByRef listAC As List(Of listAC.ACListItem), ByRef listReport As List(Of String))
        Dim ac1 As listAC.ACListItem
        Dim ac2 As listAC.ACListItem
        Dim sTitle2 As String
        Dim sReport As String
        Dim iRefno2 As Integer
        Dim iIndex As Integer
        Dim i, j As Integer

        'Remove "true" duplicates
        Dim listWarnings As New List(Of Integer)
        listAC.Sort(New listAC.ACListItem.Compare_Refno)
        ' Backwards so each RemoveAt leaves the pairs still to be compared in place; sorting puts
        ' equal RefNos next to each other.
        For i = listAC.Count - 2 To 0 Step -1
            If listAC.Item(i).RefNo = listAC.Item(i + 1).RefNo And _
                listAC.Item(i).Title.Equals(listAC.Item(i + 1).Title, StringComparison.OrdinalIgnoreCase) Then
                'Remove "true-duplicate" records
                listAC.RemoveAt(i)
            End If
        Next

        'Remaining duplicated aircraft reference numbers should be considered conflicting
        '   in all cases
        For i = 0 To listAC.Count - 2
            ac1 = listAC.Item(i)
            iRefno2 = ac1.RefNo
            sTitle2 = ac1.Title
            iIndex = 0
            sReport = ""
            ' iIndex holds the later item's RefNo when titles match and 0 when they don't. A
            ' shared RefNo reports "reused" and ends the scan for this item. Example: 5 "A" and 7
            ' "A" report "AC#5 - uses same title as #7".
            For j = i + 1 To listAC.Count - 1
                ac2 = listAC.Item(j)
                If sTitle2.Equals(ac2.Title, StringComparison.OrdinalIgnoreCase)
                    iIndex = ac2.RefNo
                Else
                    iIndex = 0
                End If
                If iRefno2 = ac2.RefNo
                    If iRefno2 = iIndex
                        'AC model has appropriate number, but the titles don't match exactly
                        sReport = " reused with same title (" & sTitle2 & ")"
                    Else
                        'AC number has been definitively reused by defferent aircraft
                        sReport = " reused with different titles (" & sTitle2 & "/" & ac2.Title & ")"
                    End If
                    Exit For
                Else
                    ' listWarnings holds positions already named, so in a chain of equal titles
                    ' each later item is listed once. bSuppressWarnings turns these title notes
                    ' off.
                    If iIndex > 0 And Not bSuppressWarnings And Not listWarnings.Contains(j)
                        'Possible model ac was given wrong number or a different ac using another number was assigned this number
                        If sReport = ""
                            sReport = " uses same title as #" & ac2.RefNo.ToString
                        Else
                            sReport &= ", " & ac2.RefNo.ToString
                        End If
                        listWarnings.Add(j)
                    End If
                End If
            Next
            If sReport <> "" Then Call ReportACIssues(listReport, iRefno2, sReport)
        Next

    End Sub

    ''' <summary>
    ''' Adds a plan's aircraft RefNo and its leg destinations (upper-cased) to the used lists
    ''' without duplicates; comment items with RefNo ≤ 0 are skipped. In counting mode each
    ''' destination gains its weekly occurrence count, e.g. repeat 1440 adds 7 and repeat 120 adds
    ''' 84.
    ''' </summary>
    Friend Sub ListUsedACandAP(ByRef fp As ListFP.FPListItem, ByRef listAC_Used As List(Of Integer), _
                                 ByRef listAP_Used As List(Of String), ByVal bCountAPUsage As Boolean)


        If fp.ACRefNo > 0
            If listAC_Used IsNot Nothing
                MakeUniqueList_Int(listAC_Used, fp.ACRefNo)
            End If
            If listAP_Used IsNot Nothing
                For k As Integer = 0 To fp.Legs.Count - 1
                    Dim sDes As String = fp.Legs.Item(k).Dest_ICAO.ToUpper
                    If bCountAPUsage
                        MakeUniqueListandCount_Str(listAP_Used, sDes, CInt(10080 / fp.Repeat))
                    Else
                        MakeUniqueList_Str(listAP_Used, sDes)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the missing lists with used RefNos not found in listAC and used ICAOs not found in
    ''' listAP (ignoring case), using linear searches. Passing Nothing for a used or missing list
    ''' skips that half, as ConvertFPList9ToX does for aircraft.
    ''' </summary>
    Friend Sub ListMissingACsAndAPs(ByRef listAC As List(Of listAC.ACListItem), ByRef listAP As List(Of listAP.APListItem), _
                                    ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String), _
                                    ByRef listMissingACs As List(Of Integer), ByRef listMissingAPs As List(Of String))
        Dim i As Integer
        Dim iRefNo As Integer

        If listUsedACs IsNot Nothing And listMissingACs IsNot Nothing
            'Always clean existing list before adding (New) or removing from it
            listMissingACs.Clear

            For Each iRefNo In listUsedACs
                i = listAC.Count - 1
                While i >= 0
                    If iRefNo = listAC.Item(i).RefNo
                        Exit While
                    End If
                    i -= 1
                End While
                If i < 0 Then listMissingACs.Add(iRefNo)

                If bAbort Then Exit For
            Next
        End If

        If Not bAbort AndAlso listUsedAPs IsNot Nothing And listMissingAPs IsNot Nothing
            listMissingAPs.Clear

            For Each sAP As String In listUsedAPs
                i = listAP.Count - 1
                While i >= 0
                    If listAP.Item(i).ICAO.Equals(sAP, StringComparison.OrdinalIgnoreCase) Then
                        Exit While
                    End If
                    i -= 1
                End While
                If i = -1
                    listMissingAPs.Add(sAP)
                End If

                If bAbort Then Exit For
            Next
        End If


    End Sub

    ''' <summary>
    ''' Converts every real plan's airports through ConvertFP9ToX, writes each item back, and then
    ''' sets bFSX_Airports. Once that flag is set, ConvertFP9ToX returns without changes, so
    ''' converting twice does nothing. Report lines are prefixed with the plan's 1-based position.
    ''' </summary>
    Friend Sub ConvertFPList9ToX(ByRef listFP As List(Of ListFP.FPListItem),
                                 ByRef listAC As List(Of listAC.ACListItem),
                                 ByRef listAP As List(Of listAP.APListItem))
        Dim listUsedAPs As New List(Of String)
        Dim listMissingAPs As New List(Of String)
        Dim fp As New ListFP.FPListItem
        Dim i As Integer
        Dim listConversionReport As New List(Of String)
        Dim sMsg As String

        'Only need to validate FS9 airports
        ProgressBar.NewProgressBar_1(listFP.Count, "Converting to FSX airports", "Convert")
        For i = 0 To listFP.Count - 1
            fp = listFP.Item(i)
            sMsg = ""
            If fp.ACRefNo > 0
                ConvertFP9ToX(fp, listAC, listAP, sMsg, listUsedAPs, True, False)

                If sMsg <> ""
                    listConversionReport.Add(MsgNewLine(i + 1, "LINE ") & sMsg)
                End If

                listFP.Item(i) = fp
            End If
            ProgressBar.IncProgressBar_1(1)
            If bAbort Then Return
        Next
        bFSX_Airports = True
        ProgressBar.CloseProgressBar_1

        ListMissingACsAndAPs(listAC, listAP, Nothing, listUsedAPs, Nothing, listMissingAPs)

        If listConversionReport.Count > 0
            OutputListMsg(listConversionReport, "The following errors were encountered and/or updates made while converting " & _
            sCurrentFPFile_TitleBar & "for use with FSX:", "Conversion Report", Nothing, listMissingAPs, "")
        Else
            MsgBox("Flight Plan List converted for use with FSX without error.")
        End If
    End Sub

    ''' <summary>
    ''' Checks each leg's destination against the airport data and replaces it with the validated
    ''' ICAO, appending one message per issue. Returns True when there were no messages; plans with
    ''' RefNo ≤ 0, or with bFSX_Airports already set, return True untouched.
    ''' </summary>
    Friend Function ConvertFP9ToX(ByRef fp As ListFP.FPListItem, ByRef listAC As List(Of listAC.ACListItem), _
                                  ByRef listAP As List(Of listAP.APListItem), ByRef sMsg As String, _
                                  ByRef listUsedAPs As List(Of String), ByVal bAPMsg As Boolean, ByVal fChkMidnight As Boolean) As Boolean
        Dim leg As New ListFP.FPListItem.Leg
        Dim sArrICAO, sDepICAO, sLegMsg As String
        Dim bWeekly, bDesHasSID As Boolean
        Dim sErrMsg As String = ""
        Dim aptData() As String

        If fp.ACRefNo > 0 And Not bFSX_Airports
            bWeekly = (fp.Repeat = 10080)
            For i As Integer = 0 To fp.Legs.Count - 1
                sLegMsg = vbNewLine & "Leg " & (i + 1).ToString("00") & ": "

                leg = fp.Legs(i)
                sArrICAO = leg.Dest_ICAO
                If sArrICAO = ""
                    sErrMsg &= sLegMsg & "Destination airport missing"
                    fp.Valid = False
                Else
                    ' The result is "*" when the code is not accepted. Otherwise it is reduced to
                    ' a bare ICAO by ExtractAPDes and stored as the leg's destination.
                    sDepICAO = ValidateAirport(listAP, sArrICAO, True, False, True, 1, True)

                    If sDepICAO = "*"
                        'Not a valid ICAO code
                        sErrMsg &= sLegMsg & """" & sArrICAO & """ not a valid ICAO code"

                        If AIFP2.listAP.GetAPListIndex_ICAO(listAP, sDepICAO) = -1 Then
                            fp.Valid = False
                        End If
                    Else
                        'Make sure that FP airport name is ICAO only
                        sDepICAO = AIFP2.listAP.ExtractAPDes(sDepICAO)
                        leg.Dest_ICAO = sDepICAO
                        If listUsedAPs IsNot Nothing Then MakeUniqueList_Str(listUsedAPs, sDepICAO)
                        aptData = listAirport.GetAirportData_ICAO(sDepICAO)
                        bDesHasSID = (aptData(8) <> "")

                        ' Which message is written depends on the looked-up airport data. The
                        ' replacement note is only added when the code changed and bAPMsg is set.
                        If bDesHasSID
                            'Airport confirmed
                            If Not sDepICAO.Equals(sArrICAO, StringComparison.OrdinalIgnoreCase)
                                If bAPMsg
                                    sErrMsg &= sLegMsg & "FS9 airport """ & sArrICAO & """ replaced with """ & sDepICAO & """"
                                End If
                            End If
                        Else
                            If bAPMsg
                                'First determine whether the airport is hosted in the current version of FSX
                                If aptData(4) <> ""
                                    sErrMsg &= sLegMsg & "Airport """ & sArrICAO & """ not available in FSX"
                                Else
                                    sErrMsg &= sLegMsg & "Airport """ & sArrICAO & """ not in AirportList.dat"
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            sMsg &= sErrMsg

            Return (sErrMsg = "")
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rotates the legs so they start at the first point where departure time goes down, putting a
    ''' wrapped leg order back into sequence. It moves items from whichever end is shorter. A list
    ''' that never decreases, or has one leg, is left as it is.
    ''' </summary>
    Private Sub SortLegs(ByRef fp As ListFP.FPListItem)
        Dim i, j As Integer
        Dim leg As ListFP.FPListItem.Leg
        Dim iChangePt As Integer

        'For safety, ensure that aircraft waiting between legs is listed
        '   in chronological order.
        i = fp.Legs.Count
        For iChangePt = 1 To i - 1
            If fp.Legs.Item(iChangePt).DepTime < fp.Legs.Item(iChangePt - 1).DepTime
                Exit For
            End If
        Next
        If iChangePt < i
            ' Example: departures 900,100,300,600 change at index 1, which is under 4\2, so one
            ' leading leg moves to the end, giving 100,300,600,900.
            If iChangePt < i \ 2
                For j = 0 To iChangePt - 1
                    leg = fp.Legs.Item(0)
                    fp.Legs.Add(leg)
                    fp.Legs.RemoveAt(0)
                Next
            Else
                ' Example: departures 600,900,100,300 change at index 2, so the last leg moves to
                ' the front twice, giving 300,600,900,100 and then 100,300,600,900.
                For iChangePt = i - 1 To iChangePt Step -1
                    leg = fp.Legs.Item(i - 1)
                    fp.Legs.Insert(0, leg)
                    fp.Legs.RemoveAt(i)
                Next
            End If
        End If
    End Sub
#End Region

End Module
