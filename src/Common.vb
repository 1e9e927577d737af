Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports System.IO.File

Module Common

    Friend Const AIFP_THIS_VERSION As String = "2.1.21"
    Friend Const AIFP_NAME As String = "AI Flight Planner"
    Friend Const AIFP_TITLE As String = AIFP_NAME & " - Version " & AIFP_THIS_VERSION
    Friend Const AIFP_VERSION_NEEDS_UPDATE As String = "1.39"


    '-----------------------------------------
    ' Constants
    '-----------------------------------------
    Friend Const UTC_STRING As String = "[UTC]"
    Friend Const AD_BUFFER As Integer = 5
    Friend Const AD_BUFFER_TNG As Integer = 1
    Friend Const ETDPRESET As Integer = 20
    Friend Const CONFIRM_MSG_DURATION As Integer = 2000
    ''' <summary>
    ''' OutputLongMsg sends text longer than this to the report window instead of a message box.
    ''' </summary>
    Friend Const LONG_MSG_LENGTH As Integer = 256
    Friend Const INVALID_FN As Integer = -1
    Friend Const INVALID_ALT As Integer = -1000
    ''' <summary>
    ''' ValidateFP tests for this value to report missing times. Because it is negative,
    ''' CalcDDE_Direct never computes an ETA from it.
    ''' </summary>
    Friend Const INVALID_TIME As Integer = -2500

    ' Character returned if AC file not found
    Friend Const DUMMY_AC_FILEITEM As String = "AC#0,0,""""" ' Title = ""
    Friend Const DUMMY_AC_FILEITEM_REFNO As Integer = 0
    Friend Const DUMMY_AP_FILEITEM As String = "*#@,N0* 0',E0* 0',0"
    Friend Const DUMMY_AP_FILEITEM_ICAO As String = "*#@"
    Friend Const EMPTY_LIST_ITEM As String = "   " ' 3 spaces
    Friend Const NO_IATA As String = "*"

    ' Field numbers for listAP_Main.  See AirportList.vb for details.
    Friend Const APLIST_COUNTRY As Integer = 0
    Friend Const APLIST_REGION As Integer = 1
    Friend Const APLIST_CITY As Integer = 2
    Friend Const APLIST_NAME As Integer = 3
    Friend Const APLIST_LAT As Integer = 4
    Friend Const APLIST_LON As Integer = 5
    Friend Const APLIST_ELEV As Integer = 6
    Friend Const APLIST_FLAG_9 As Integer = 7
    Friend Const APLIST_FLAG_X As Integer = 8
    Friend Const APLIST_ICAO As Integer = 9
    Friend Const APLIST_IATA As Integer = 10
    Friend Const APLIST_SIZE As Integer = 11

    ' Field numbers for Flight Plan arrays
    Friend Const FPBASE_ACREFNO As Integer = 0
    Friend Const FPBASE_ACREG As Integer = 1
    Friend Const FPBASE_LEVEL As Integer = 2
    Friend Const FPBASE_REPEAT As Integer = 3
    Friend Const FPBASE_IFR_VFR As Integer = 4
    Friend Const FPBASE_SIZE As Integer = 5
    Friend Const FPLEG_START As Integer = 5
    Friend Const FPLEG_DEPTIME As Integer = 0
    Friend Const FPLEG_ARRTIME As Integer = 1
    Friend Const FPLEG_ALT As Integer = 2
    Friend Const FPLEG_FR As Integer = 3
    Friend Const FPLEG_FN As Integer = 4
    Friend Const FPLEG_DEST As Integer = 5
    Friend Const FPLEG_SIZE As Integer = 6

    ' Field numbers for ac arrays
    Friend Const AC_REFNO As Integer = 0
    Friend Const AC_CRUISE As Integer = 1
    Friend Const AC_TITLE As Integer = 2
    Friend Const AC_SIZE As Integer = 3

    ' Field numbers for Airport list in TextList()
    Friend Const AP_ICAO As Integer = 0
    Friend Const AP_LAT As Integer = 1
    Friend Const AP_LON As Integer = 2
    Friend Const AP_ELEV As Integer = 3
    Friend Const AP_SIZE As Integer = 4

    ' Field numbers for array in TZ_List
    Friend Const TZ_COUNTRY As Integer = 0
    Friend Const TZ_REGION As Integer = 1
    Friend Const TZ_CITY As Integer = 2
    Friend Const TZ_STANDARD As Integer = 3
    Friend Const TZ_SUMMER As Integer = 4
    Friend Const TZ_SIZE As Integer = 5

    ' Traffic file templates
    Friend Const TEMPLATE_ALL As String = ""
    Friend Const TEMPLATE_AIRCRAFT As String = "Aircraft"
    Friend Const TEMPLATE_AIRPORTS As String = "Airports"
    Friend Const TEMPLATE_FLIGHTPLANS As String = "Flightplans"
    Friend Const TEMPLATE_CFG As String = "AIFPCfg"
    Friend Const TEMPLATE_TRAFFIC As String = "Traffic"


    '-----------------------------------------------------------------------------
    ' AI airplane behavior constants
    '-----------------------------------------------------------------------------

    Friend Const AI_DELAY_SH As Integer = 15
    Friend Const AI_DELAY_LH As Integer = 15

    Friend Const AI_USERETA_ALLOWANCE As Integer = 2

    Friend Const TRAFFIC_CONVERT As Integer = 1
    Friend Const TRAFFIC_FIND_AC As Integer = 2
    Friend Const TRAFFIC_FIND_FS9 As Integer = 3
    Friend Const TRAFFIC_ARE_AC_USED As Integer = 4
    Friend Const TRAFFIC_MISSING_AC As Integer = 5
    Friend Const TRAFFIC_RESTORE As Integer = 6
    Friend Const TRAFFIC_WHERE_AC_USED As Integer = 7
    Friend Const TRAFFIC_VALIDATE As Integer = 8
    Friend Const TRAFFIC_UNUSED_AC As Integer = 9
    Friend Const TRAFFIC_CHECKVISIT As Integer = 10

    '-----------------------------------------------------------------------------
    '   Flight Simulator Version Selction
    '-----------------------------------------------------------------------------
    Friend Const FSVER_NONE As Integer = -1
    ''' <summary>
    ''' FSVER_NONE must stay -1, because ValidateFP compares fFSVer with -1 directly.
    ''' </summary>
    Friend Const FSVER_FS9 As Integer = 0
    Friend Const FSVER_FSX As Integer = 1

    Friend fTargetFSVer As Integer
    Friend sTargetFSVer As String
    Friend sPath_TargetFSVer As String

    Friend sPath_FS9 As String = ""         ' Path to the FS9 system folders specified in our AIFP.cfg
    Friend sPath_FSX As String = ""         ' Path to the FSX system folders specified in our AIFP.cfg
    Friend sBaseFolder_FS9 As String = ""   ' What is saved in the .cfg file (path where FS9 or "*")
    Friend sBaseFolder_FSX As String = ""   ' What is saved in the .cfg file (path where FSX or "*")
    Friend sPath_FS9_Cfg As String = ""     ' Path to the FS9 .cfg IF the system is running FSX
    Friend sPath_FSX_Cfg As String = ""     ' Path to the FSX .cfg IF the system is running FS9

    '-------------------------------------------------------------------------
    '   Other globals
    '-------------------------------------------------------------------------
    Friend Const TIMEOUT_PERIOD As Integer = 5000

    Friend sCurrentACFile As String = ""
    Friend sCurrentTrafficFile As String = ""
    Friend sCurrentFPFile As String = Application.StartupPath & "\FlightPlans"
    Friend sCurrentFPFile_TitleBar As String = ""
    Friend sLastACDir As String = ""            ' Last directory an AC was cxtracted from
    Friend sLastAIFolder As String = ""         ' Last AIFolder processed
    Friend sLastFileLoaded As String = ""
    Friend sLastFileLoaded_Dir As String = ""
    Friend sLastTextFile As String = ""
    Friend sLastTextFile_Dir As String = Application.StartupPath & "\FlightPlans"
    Friend sLastZipFile As String = ""
    Friend sLastZipFile_Dir As String = ""
    Friend sLastTrafficFile As String = ""
    Friend sLastTrafficFile_Dir As String = ""
    Friend sLastCompilePath As String = ""      ' Last path Compiled to
    Friend sLastICAOSelected As String = ""
    Friend sLastSimObjectsFolder As String = ""

    Friend bAbort As Boolean = False
    Friend bCompileRaw As Boolean = False       ' FP File formatr chosen by user
    Friend nHighestACRefNo As Integer = 0
    Friend nRefNo_Start As Integer
    Friend bStartup As Boolean
    Friend bOpenEditorOnStartup As Boolean = False
    Friend bShowMissingACs As Boolean = True

    ' These lists hold the data from the files
    Friend listFP_Main As New List(Of ListFP.FPListItem)
    Friend listAC_Main As New List(Of listAC.ACListItem)
    Friend listAP_Main As New List(Of listAP.APListItem)
    Friend listLG_Main As New List(Of ListLG.LGListItem)
    Friend listRepaintZips As New List(Of String)
    Friend listMissingACs As New List(Of MissingAC)

    ' This list holds the data before any user sort changes to Listbox for comparison
    Friend listLG_DpyCtrl As New List(Of ListLG.LGListItem)

    Friend listAirportList As New List(Of String)
    Friend listICAOIndex As New List(Of String)
    Friend listIATAIndex As New List(Of String)
    Friend listUTCOffsets As New List(Of String)

    ' List of where Time Zones occur
    Friend listTimeZones As New List(Of String)

    Friend listAirports_Temp As New List(Of String)

    ' Used to keep track of Aircraft.cfg data
    Friend listCfg As New List(Of String)


    Friend bACListCreated As Boolean = False
    Friend bACListChanged As Boolean = False
    Friend bFPListChanged As Boolean = False
    Friend bLGListChanged As Boolean = False
    Friend bNewACList As Boolean = False

    ' Editor variables.
    Friend currentFP As ListFP.FPListItem = New ListFP.FPListItem
    Friend currentLG As ListLG.LGListItem = New ListLG.LGListItem
    Friend iLegInEditor As Integer = -1
    Friend bLegEdited As Boolean = False
    Friend iLastSelectedLG As Integer = -1

    '---------------------------------------------------------
    ' User definable options.  See OptionsEditor.vb
    '---------------------------------------------------------
    Friend bTargetFSVerInstalled As Boolean = False
    Friend bReloadOnStartup As Boolean = False
    Friend bBackupFiles As Boolean = False  ' This option, "backupfiles", enables backup copy creation
    Friend bSuppressWarnings As Boolean = False
    Friend bIDNonStockAPs As Boolean = False
    Friend bAccessAllDrives As Boolean = False
    Friend bNoUpdateOnStartup As Boolean = False
    Friend sUpdateServer As String = ""     ' Address of the update files; "" keeps CheckForUpdate's own
    Friend bUseIATA As Boolean = False
    Friend bNoFS9cfg As Boolean = False
    Friend bNoFSXcfg As Boolean = False
    Friend sLastChecked_Message As String = ""
    Friend nSit_Minimum As Integer = 5
    Friend nETDPreset As Integer = 20
    Friend sTimeZone As String = UTC_STRING
    Friend fLastCompile_FSVer As Integer = FSVER_NONE
    Friend sLastCompile_Dir As String = ""
    Friend sLastCompile_Dir_FS9 As String = ""
    Friend sLastCompile_Dir_FSX As String = ""
    Friend bConsolidate As Boolean = False
    Friend sLastVersionRun As String = ""

    Friend bUseLocalTime As Boolean = False
    Friend bUseSummerTime As Boolean = False
    Friend nTimeZoneOffset As Integer = 0

    ' Variables and functions used by FlightPlanEditor and AirportEditor
    Friend nNumLegs As Integer = 0                ' Total number of such Legs
    Friend sStartsAtAirport_ICAO As String = ""   ' ICAO

    ' Flight Simulator Version. Only FS9 or FSX can be selected.
    Friend sLastAirportEdit_FSVer As String = ""

    Friend sFolder_Repaints As String = Application.StartupPath & "\Repaints"
    Friend bAlwaysRenumberACs As Boolean = False
    Friend bUseACCfgCruiseSpeed As Boolean = False

    '----------------------------------------------
    ' FPListDpy Options. See frmOptions.vb
    '----------------------------------------------
    Friend bToolTips As Boolean = True
    Friend bShowAP_Name As Boolean = True
    Friend bShowAP_City As Boolean = True
    Friend bShowAP_UTCOffset As Boolean = True

    '-------------------------------------------------------------------------------
    Friend bConDupTitles As Boolean = False
    Friend bAskConDupTitles As Boolean = False
    Friend nNormalizeLGListDepTimes As Integer = 0
    Friend bVersionChangeSinceCompile As Boolean = False
    Friend bSaveAllTextures As Boolean = False
    Friend bUse32bitTextures As Boolean = False

    Friend bUnpackMsgBox As Boolean = False
    Friend sLastChecked_Version As String = ""

    '-------------------------------------------------------------------------------

    Friend bFSX_Format As Boolean = False
    Friend bFSX_Airports As Boolean = False


    '-----------------------------------------------------------------------------
    '   Flight Simulator Version Selction subroutines
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    '   Select the Flight Simulator version        
    '-----------------------------------------------------------------------------
    Friend Sub SelectFSVersion(ByVal bChecked_FS9 As Boolean, ByVal bChecked_FSX As Boolean)
        ' During startup only the target globals at the end are set. sBaseFolder is "" when
        ' not yet asked, "*" when declined, or otherwise the verified folder.
        Dim sMsg As String
        Dim sPath As String
        Dim sPrompt As String

        If Not bStartup Then

            If bChecked_FS9 Then

                ' Repeats until a folder holding the executable is chosen or the path is
                ' empty. A saved folder that no longer holds it is cleared, so the next pass
                ' asks again.
                Do
                    ' Establish path to FS9 if unknown
                    '-----------------------------------
                    If sBaseFolder_FS9 = "" Then
                        sPath = ""
                        sPrompt = "Please identify the FS9 base folder."
                        sPath_FS9 = Utilities.BrowseFolders(sPath, sPrompt)
                    ElseIf sBaseFolder_FS9 <> "*" Then
                        sPath_FS9 = sBaseFolder_FS9
                    End If

                    ' An empty path is stored as "*" so the user is not asked again.
                    If sPath_FS9 = "" Then
                        sBaseFolder_FS9 = "*"
                        Exit Do
                    Else
                        sPrompt = sPath_FS9 & "\FS9.exe"
                        If FileExists(sPrompt, False) Then
                            sBaseFolder_FS9 = sPath_FS9
                            Exit Do
                        Else
                            If sBaseFolder_FS9 <> "" Then
                                sMsg = "The previously entered path no longer contains"
                                sBaseFolder_FS9 = ""
                            Else
                                sMsg = "The selected folder does not contain"
                            End If

                            MsgBox(sMsg & " FS9.  Please select another folder")
                        End If
                    End If
                Loop

                ' The target becomes FS9 even when no folder was found; bTargetFSVerInstalled
                ' below is then False.
                fTargetFSVer = FSVER_FS9

            ElseIf bChecked_FSX Then

                Do
                    ' Establish path to FSX if unknown
                    '----------------------------------
                    If sBaseFolder_FSX = "" Then
                        sPath = ""
                        sPrompt = "Please identify the FSX base folder."
                        sPath_FSX = Utilities.BrowseFolders(sPath, sPrompt)
                    ElseIf sBaseFolder_FSX <> "*" Then
                        sPath_FSX = sBaseFolder_FSX
                    End If

                    If sPath_FSX = "" Then
                        sBaseFolder_FSX = "*"
                        Exit Do
                    Else
                        sPrompt = sPath_FSX & "\FSX.exe"
                        If FileExists(sPrompt, False) Then
                            sBaseFolder_FSX = sPath_FSX
                            Exit Do
                        Else
                            If sBaseFolder_FSX <> "" Then
                                sMsg = "The previously entered path no longer contains"
                                sBaseFolder_FSX = ""
                            Else
                                sMsg = "The selected folder does not contain"
                            End If

                            MsgBox(sMsg & " FSX.  Please select another folder")
                        End If
                    End If
                Loop

                fTargetFSVer = FSVER_FSX

            End If

            ' Aircraft paths are looked up again for the new target before the list is
            ' redrawn, and the missing-aircraft list is rebuilt from them, as after a load.
            listAC.FindPathsToACs(listAC_Main, CType(fTargetFSVer, FSVersion))
            FillMissingACsList()

            '--------------------------------------------------------------
            ' Update ACListDpy
            '--------------------------------------------------------------
            Main_Panel.RefreshACList()

        End If

        '--------------------------------------------------------------
        ' Set the target version globals
        '--------------------------------------------------------------
        If fTargetFSVer = FSVER_FSX Then
            bTargetFSVerInstalled = (sPath_FSX <> "")
            sTargetFSVer = "FSX"
            sPath_TargetFSVer = sPath_FSX
        ElseIf fTargetFSVer = FSVER_FS9 Then
            bTargetFSVerInstalled = (sPath_FS9 <> "")
            sTargetFSVer = "FS9"
            sPath_TargetFSVer = sPath_FS9
        Else
            bTargetFSVerInstalled = False
            sTargetFSVer = ""
            sPath_TargetFSVer = ""
        End If

    End Sub

    '-----------------------------------------------------------------------------
    '   Set the values of the FS9/FSX radio buttons
    '-----------------------------------------------------------------------------
    Friend Sub SetFSVerRBs(ByRef rbFS9 As RadioButton, ByRef rbFSX As RadioButton, _
                           ByVal fVer As Integer, ByVal bEnable As Boolean)

        ' A version without a folder cannot be chosen. Neither button is ever unchecked, so
        ' FSVER_NONE leaves the current check as it is.
        If bEnable Then
            rbFS9.Enabled = (sPath_FS9 <> "")
            rbFSX.Enabled = (sPath_FSX <> "")
        End If
        If fVer = FSVER_FS9 Then
            rbFS9.Checked = True
        ElseIf fVer = FSVER_FSX Then
            rbFSX.Checked = True
        End If

    End Sub

    '-----------------------------------------------------------------------------
    '   Return FS Ver in STring format from integer flag in INI file
    '-----------------------------------------------------------------------------
    Friend Function MakeFSVerString(ByVal fFSVer As Integer) As String
        If fFSVer = FSVER_FS9 Then Return "FS9"
        If fFSVer = FSVER_FSX Then Return "FSX"
        Return ""
    End Function

    '-----------------------------------------------------------------------------
    '   Return FS Ver flag from which mode selected
    '   by radiobuttons (0=FS9, 1=FSX, -1=unselected/unchangeable)
    '-----------------------------------------------------------------------------
    Friend Function MakeFSVerFlag(ByRef rbFS9 As RadioButton, ByRef rbFSX As RadioButton) As Integer
        ' A button that is checked but disabled counts as no selection.
        If rbFS9.Enabled And rbFS9.Checked Then Return FSVER_FS9
        If rbFSX.Enabled And rbFSX.Checked Then Return FSVER_FSX
        Return FSVER_NONE
    End Function

    '-------------------------------------------------------------------------
    '   Returns the path to FS(X/9) folder
    '-------------------------------------------------------------------------
    Friend Function GetFSVerPath(ByVal bFS9 As Boolean, ByVal bFSX As Boolean) As String
        ' bFSX is not read: any call with bFS9 False returns the FSX path.
        If bFS9 Then Return sPath_FS9
        Return sPath_FSX
    End Function

    '-------------------------------------------------------------------------
    '   Returns the path to FS(X/9) aircraft.cfg file
    '-------------------------------------------------------------------------
    Friend Function GetFSVerCfgPath(ByVal bFS9 As Boolean, ByVal bFSX As Boolean) As String
        ' As in GetFSVerPath, bFSX is not read.
        If bFS9 Then Return sPath_FS9_Cfg
        Return sPath_FSX_Cfg
    End Function

    '------------------------------------------------------------------------------
    ' Returns the file FS version as passed in the name of an ac title/path file.
    ' Returns constant FSVER_NONE (-1) if the file dies not specify a version.
    '------------------------------------------------------------------------------
    Friend Function GetFSVerFromFileName(ByVal sFileName As String) As Integer

        Dim nVer As Integer = FSVER_NONE

        ' Trim off existing extension
        If sFileName.EndsWith(".bgl", StringComparison.OrdinalIgnoreCase) Or _
            sFileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then _
            sFileName = sFileName.Substring(0, sFileName.Length - 4)
        ' The name must end in "_FS" plus one character. "Traffic_FSX.bgl" becomes
        ' "Traffic_FSX" and gives FSVER_FSX; "Plan_FS10.txt" gives FSVER_NONE.
        If (sFileName.LastIndexOf("_FS", StringComparison.OrdinalIgnoreCase) <> sFileName.Length - 4) Then Return nVer

        ' Only "9" and "X" (in either case) map to a version. Any other last character keeps
        ' FSVER_NONE.
        If sFileName.EndsWith("9") Then
            nVer = FSVER_FS9
        ElseIf sFileName.EndsWith("X", StringComparison.OrdinalIgnoreCase) Then
            nVer = FSVER_FSX
        End If

        Return nVer

    End Function

    '------------------------------------------------------------------------------
    ' Based on given FSVer, the validated airport name is returned.
    ' If it is not a valid code and is not in AirportList.dat, sAP = "*"
    '------------------------------------------------------------------------------
    Friend Function ValidateAirport(ByRef listAP As List(Of AIFP2.listAP.APListItem), ByVal sAP As String, ByVal bICAO As Boolean, _
                                    ByVal fMessage As Boolean, ByVal fUpdateFS9APs As Boolean, _
                                    ByVal fFSVer As Integer, ByVal bUpdateList As Boolean) As String

        ' Returns the listAP name of the airport. Returns "" when the entry is empty, is "?",
        ' or the user discards it. Returns "*" for anything else that contains "?" or is not 3
        ' or 4 characters long. May add an entry to listAP or replace one.
        Dim bChanged As Boolean
        Dim nAPListIndex As Integer
        Dim sMsg As String
        Dim sAP_FSVer As String
        Dim sAvailableIn As String
        Dim listAPData(APLIST_SIZE - 1) As String
        Dim apli As AIFP2.listAP.APListItem = Nothing

        sMsg = ""

        sAP = AIFP2.listAP.ExtractAPDes(sAP)

        ' When FSX airport data is loaded, FS9 codes are never converted automatically.
        If bFSX_Airports Then fUpdateFS9APs = False

        ' If an FS9 airport that has been renamed in FSX and if
        ' the message flag is set, then see if user wants us to 
        ' change it to the FSX name.
        If sAP.IndexOf("?") = -1 Then  ' question marks are temporary wildcards, not real airport code characters
            If sAP.Length = 3 OrElse sAP.Length = 4 Then

                ' Airport is a user-entered string
                If bICAO Then
                    listAPData = listAirport.GetAirportData_ICAO(sAP)
                Else
                    listAPData = listAirport.GetAirportData_Des(sAP)
                End If
                If listAPData(APLIST_LAT) <> "" Then
                    If fMessage Or fUpdateFS9APs Then
                        sAP_FSVer = listAPData(APLIST_FLAG_9)
                        ' A FLAG_9 value longer than one character holds the FSX designation
                        ' of a renamed FS9 airport.
                        If sAP_FSVer.Length > 1 Then

                            ' If we have an FS9 airport that has a different FSX name and its message flag is set,
                            ' then see if user wants us to change it to FSX name.
                            If Not fUpdateFS9APs AndAlso fMessage And fFSVer = FSVER_FSX Then
                                bChanged = MsgBox("""" & sAP & """ is a FS9 airport that has been renamed in FSX.  " & _
                                                      "Would you like to use the FSX designation?", _
                                                      MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                            Else
                                bChanged = False
                            End If
                            ' The recursive call passes bICAO as True and both fMessage and
                            ' fUpdateFS9APs as False, so it can neither prompt nor recurse
                            ' again.
                            If bChanged Or fUpdateFS9APs Then Return ValidateAirport(listAP, sAP_FSVer, True, False, False, fFSVer, bUpdateList)

                        ElseIf fMessage Then
                            sAvailableIn = ""
                            ' An empty FLAG_9 with an FS9 target, or an empty FLAG_X with an
                            ' FSX target, means the airport exists only in the other version.
                            If sAP_FSVer = "" AndAlso fFSVer = FSVER_FS9 Then
                                sAvailableIn = "FSX"
                            ElseIf listAPData(APLIST_FLAG_X) = "" AndAlso fFSVer = FSVER_FSX Then
                                sAvailableIn = "FS9"
                            End If
                            If sAvailableIn <> "" Then MsgBox("""" & sAP & """ " & "is available only in " & sAvailableIn & ".")
                        End If
                    End If

                    nAPListIndex = AIFP2.listAP.GetAPListIndex_ICAO(listAP, listAPData(APLIST_ICAO))
                    If nAPListIndex <> -1 Then apli = AIFP2.listAP.GetAPListItem_Index(listAP, nAPListIndex)

                Else
                    ' The message text is built even when fMessage is False. If sMsg is still
                    ' non-empty later, the new listAP item is marked NoAsk.
                    sMsg = """" & sAP & """ is not in AirportList.dat"

                    ' Get index to listAP if it is there
                    If bICAO Then
                        nAPListIndex = AIFP2.listAP.GetAPListIndex_ICAO(listAP, listAPData(APLIST_ICAO))
                    Else
                        nAPListIndex = AIFP2.listAP.GetAPListIndex_Des(listAP, listAPData(APLIST_ICAO))
                    End If

                    ' Pick listAP data to add list above
                    If nAPListIndex <> -1 Then
                        apli = AIFP2.listAP.GetAPListItem_Index(listAP, nAPListIndex)

                        ' Should we ask again about incomplete data? NO if noask is set
                        If apli IsNot Nothing AndAlso Not apli.NoAsk Then
                            sMsg = sMsg & " but unverified positional data is available."
                        Else
                            sMsg = ""
                        End If

                    Else
                        sMsg = sMsg & ".  Would you like to add it to ""AirportList.dat""?"
                    End If

                    If fMessage AndAlso sMsg <> "" Then
                        ' Get permission to add it to AirportList.dat
                        If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            OpenAirportEditor(sAP)
                            ' Retry to get data
                            If bICAO Then
                                listAPData = listAirport.GetAirportData_ICAO(sAP)
                            Else
                                listAPData = listAirport.GetAirportData_Des(sAP)
                            End If
                        Else
                            ' Only an airport missing from both AirportList.dat and listAP is
                            ' offered for discard.
                            If nAPListIndex = -1 Then
                                sMsg = "Discard it?"
                                If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    Return ""   ' Airport is to be discarded.
                                End If
                            End If
                        End If
                    End If
                End If

                '--------------------------------------------------------
                ' Add the airport to listAP when it is not there, or when
                ' the current listAP data has no position or lacks both
                ' city and name that the new data can supply.
                '--------------------------------------------------------
                If nAPListIndex = -1 OrElse (apli IsNot Nothing AndAlso _
                        ((apli.Latitude = 0 AndAlso apli.Longitude = 0) OrElse _
                         (apli.City = "" AndAlso listAPData(APLIST_CITY) <> "-" And _
                          apli.Name = "" AndAlso listAPData(APLIST_NAME) <> "-"))) Then

                    ' The entry is rebuilt from AirportList data when listAP lacks the
                    ' airport, has no position (0,0), or has neither city nor name while the
                    ' file supplies both as something other than "-".
                    apli = AIFP2.listAP.MakeAPListItemFromAirport(listAPData)

                    ' NoAsk stops later calls from asking about unverified position data for
                    ' this airport.
                    If sMsg <> "" Then
                        ' Indicate that we have asked previously and got an answer of "no"
                        apli.NoAsk = True
                    End If

                    nAPListIndex = AIFP2.listAP.PutAPItemInList(listAP, apli, nAPListIndex, False, bUpdateList)

                End If

                ' The returned name comes from listAP at the index that PutAPItemInList gave,
                ' not from the entered text.
                sAP = AIFP2.listAP.GetAPName_Index(listAP, nAPListIndex)
                Return sAP

            End If
        End If

        '------------------------------------------------------------------
        ' Invalid. "?" is used as wildcard only in the Airport Editor
        '------------------------------------------------------------------
        If sAP = "" Or sAP = "?" Then
            sAP = ""
        Else
            ' This message is shown even when fMessage is False.
            MsgBox("Entry is not a valid airport code.")
            sAP = "*"
        End If

        Return sAP

    End Function

    '------------------------------------------------------------------------------
    '   FILE VALIDATION FUNCTIONS
    '
    '   The following functions run user-entered data through the data checking 
    '   code to insure the integrity of the resultant lists before adding them
    '   to the list processing routines.
    '------------------------------------------------------------------------------

    '------------------------------------------------------------------------------
    ' This function accepts a day/time string and verifies that it is a valid day/time
    ' string and also that the day prefix and the time string are valid.  It does
    ' NOT compare depTime and ArrTime for FlightPlans. If not valid, set = to "".
    '------------------------------------------------------------------------------
    Friend Function ValidateUserEnteredTime(ByVal sTime As String, ByVal bArr As Boolean) As String

        ' Any "/" is refused, so day prefixes cannot be entered here. Arrival times may carry
        ' a two-character zone suffix.
        Dim bError As Boolean
        Dim sTimeZone As String = ""
        Dim sType As String
        Dim sMsg As String
        Dim nIndex As Integer

        sMsg = ""
        bError = False
        sTime = sTime.Trim()

        ' Disallow empty strings
        If sTime <> "" Then

            ' Check for "/"
            '-------------------------------
            bError = (sTime.IndexOf("/") >= 0)
            If bError Then
                sMsg = "Day prefix is not permitted in the editor."
            ElseIf bArr Then
                '--------------------------------------------------------------------
                ' Check for time zone ending.  Not allowed for departture times
                '-------------------------------------------------------------------
                nIndex = sTime.Length - 2
                bError = (nIndex < 0)
                If Not bError Then
                    ' The suffix is a sign plus exactly one character: "14:20+1" splits into
                    ' "14:20" and "+1". "14:20+10" does not match and is passed on whole.
                    If "+-".IndexOf(sTime.Chars(nIndex)) >= 0 Then
                        sTimeZone = (sTime & " ").Substring(nIndex).Trim
                        sTime = sTime.Substring(0, nIndex)
                    End If
                End If
            End If

            If Not bError Then
                ' The zone suffix is added back after reformatting, so "9:05+1" returns
                ' "09:05+1".
                sTime = ValidateDayTime(sTime, True)
                If sTime <> "" Then
                    sTime = sTime & sTimeZone
                Else
                    If bArr Then sType = "Arrival time" Else sType = "Departure time"
                    MsgBox(sType & " is invalid.  " & sMsg)
                    sTime = ""
                End If
            End If
        End If

        Return sTime

    End Function

    '------------------------------------------------------------------------------
    ' This function accepts a day/time string and verifies that it is a valid
    ' day/time string with all its numeric values converted into strings of numbers.
    ' The day/time string has the form:
    '
    '   DAY_PREFIX + "/" + TIME
    '   TIME = HH + ":" + MM [+ ":" + SS]
    '
    '   AND
    '
    '   DAY_PREFIX = NUMBER [+ TIME_ZONE]
    '   TIME_ZONE = "[" + ["+" | "-"] + NUMBER + "]"
    '   NUMBER = NUMERIC VALUE
    '
    ' NOTE: The time string must contain at least a value for hour and minute.
    '       If seconds is not ofund, it is set to 0.
    '
    ' ARGUMENTS:
    '   sTime:      day/time string
    '   fReformat:  If day/time is valid, return it reformatted as [D/]HH:MM
    '
    ' RETURNS
    '   A numeric string or null str if invalid.
    ' 
    '------------------------------------------------------------------------------
    Friend Function ValidateDayTime(ByVal sTime As String, ByVal fReformat As Boolean) As String

        ' Returns "" for anything that does not parse as H:MM or HH:MM with optional :SS.
        ' GetDayPrefix reads the day prefix, and it is put back only when fReformat is set.
        ' Without fReformat the time comes back as entered, minus its prefix.
        Dim nDayPrefix As Integer
        Dim nIndex As Integer
        Dim i As Integer
        Dim ii As Integer
        Dim nLen As Integer
        Dim nNumbers(2) As Integer
        Dim fError As Boolean = False

        '------------------------------------------------------
        ' Get the day prefix

        nDayPrefix = Time_and_TimeZones.GetDayPrefix(sTime)

        ' Remove day prefix from string if it is there
        sTime = sTime.Substring(("/" & sTime).LastIndexOf("/")).Trim

        ' The prefix was cut off by searching "/" & sTime. "3/12:30" becomes "12:30", and
        ' "12:30" stays whole because the only slash found is the added one at position 0.
        If sTime <> "" Then

            ' Check time portion of string
            nLen = sTime.Length()
            nIndex = 0
            i = 0

            ' Reads up to three groups of digits. The first group may have one or two digits;
            ' later groups must have exactly two. So "9:05" passes and "12:5" fails.
            Do While nIndex < nLen AndAlso i <= 2
                ii = 0
                Do While ii < 2 AndAlso (nIndex + ii) < nLen
                    If "0123456789".IndexOf(sTime(nIndex + ii)) = -1 Then Exit Do
                    ii += 1
                Loop
                ' ii is 0 when a group starts with a non-digit, for example after two
                ' delimiters in a row or a letter.
                fError = (ii = 0 Or (i > 0 AndAlso ii = 1))
                If fError Then Exit Do
                nNumbers(i) = _
                    Utilities.MakeInt(sTime.Substring(nIndex, ii), "A day/time value")
                nIndex += ii
                If nIndex = nLen Then Exit Do

                ' Get pass delimiter
                If "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(sTime.Substring(nIndex, 1).ToUpper) = -1 Then
                    ' Exactly one non-alphanumeric character is skipped between groups. A
                    ' letter is not skipped, so the next group fails.
                    nIndex += 1
                End If

                ' When the text ends on a group, i is the group count minus one: 1 for HH:MM,
                ' 2 for HH:MM:SS, and 3 (rejected) once a fourth group starts. A trailing
                ' delimiter also passes with the missing part as 0: "12:" gives 12:00 and
                ' "12:30:" gives 12:30.
                i += 1
            Loop
        End If

        '-------------------------------------------------------
        ' Bounds checking on time values

        If Not fError AndAlso i > 0 AndAlso i < 3 AndAlso nNumbers(0) < 24 AndAlso _
                nNumbers(1) < 60 AndAlso (i = 1 Or nNumbers(2) < 60) Then

            ' Reformat into string
            If fReformat Then
                ' Seconds are dropped: "7:05:30" becomes "07:05".
                sTime = nNumbers(0).ToString("00") & ":" & nNumbers(1).ToString("00")
                ' -1 from GetDayPrefix means there is no prefix. Otherwise the result looks
                ' like "2/07:05".
                If nDayPrefix <> -1 Then sTime = nDayPrefix.ToString("0") & "/" & sTime
            End If

        Else
            sTime = ""

        End If

        Return sTime

    End Function

    '------------------------------------------------------------------------------
    '   Returns error msg or "" when valid. Checks for 0 and out of bounds values.
    '------------------------------------------------------------------------------
    Friend Function ValidateAltitude(ByVal nAlt As Integer) As String

        Dim sMsg As String = "Altitude is "

        ' The accepted range is 1 to 1000, and 0 is reported as missing.
        If nAlt = 0 Then
            sMsg = sMsg & "missing"
        ElseIf nAlt < 0 Or nAlt > 1000 Then
            sMsg = sMsg & "invalid or unrealistic."
        Else
            sMsg = ""
        End If

        Return sMsg

    End Function

    '------------------------------------------------------------------------------
    '   Checks for length of aircraft registration number
    '------------------------------------------------------------------------------
    Friend Function ValidateACReg(ByVal sACReg As String) As String

        Dim sMsg As String

        ' The value is trimmed first, so surrounding spaces do not count toward the seven.
        sACReg = sACReg.Trim
        If sACReg.Length > 7 Then
            sMsg = "Registration numbers must be seven characters or less"
        Else
            sMsg = ""
        End If

        Return sMsg

    End Function

    '------------------------------------------------------------------------------
    '   Checks for legality of flight number.  IMPORTANT: Handles only positive
    '   integer flight number. Negative and fractional part numbers are not processed 
    '   here but fractional values are allowed for tng times in a flight plan file.
    '------------------------------------------------------------------------------
    Friend Function ValidateFN(ByVal sFN As String) As String

        Dim sMsg As String

        sFN = sFN.Trim
        ' Empty is allowed, and negative values pass. Only non-numeric text and values above
        ' 16383 fail.
        If sFN <> "" AndAlso (Not IsNumeric(sFN) Or Val(sFN) > 16383) Then
            sMsg = "Flight numbers must be numeric and less than 16384"
        Else
            sMsg = ""
        End If

        Return sMsg

    End Function

    '------------------------------------------------------------------------------
    '   Checks for validity of Level value
    '------------------------------------------------------------------------------
    Friend Function ValidateLevel(ByVal nLevel As Integer) As String

        Dim sMsg As String = "Activity level is "

        ' The accepted range is 1 to 100.
        If nLevel <= 0 Then
            sMsg = sMsg & "missing or invalid"
        ElseIf (nLevel <= 0) Or (nLevel > 100) Then
            sMsg = sMsg & "not a valid percentage"
        Else
            sMsg = ""
        End If

        Return sMsg

    End Function

    '------------------------------------------------------------------------------
    '   Checks for validity of Reference number value
    '------------------------------------------------------------------------------
    Friend Function ValidateACRefNo(ByVal nRefNo As Integer) As String
        If nRefNo <= 0 Or nRefNo > 65535 Then
            Return "Aircraft reference number invalid (must be between 1 and 65535)"
        Else
            Return ""
        End If
    End Function


    '------------------------------------------------------------------------------
    '   Validate AC entry.  The error found is appended to sMsg.
    '------------------------------------------------------------------------------
    Friend Function ValidateAC(ByVal ac As ListAC.ACListItem, ByRef sMsg As String) As Boolean

        Dim sError As String

        ' Only the first failing check is reported. Its text is appended to sMsg with no
        ' separator, so callers add their own.
        sError = ValidateACRefNo(ac.RefNo)
        If sError = "" Then
            If ac.Title = "" Then
                sError = "Aircraft title missing"
            ElseIf ac.Cruise = 0 Then
                sError = "Aircraft cruise speed missing"
            End If
        End If

        sMsg = sMsg & sError

        Return (sError = "")

    End Function


    '------------------------------------------------------------------------------
    ' Validates a FlightPlan and its legs
    '
    ' This module handles all validation checks.  Subsequent modules may assume
    ' data integrity and perform operations on the current file without further
    ' checking.
    '
    ' PARAMETER
    '   fp:         The Flight Plan being validated.
    '   fFSVer:     The FS version being checked for, -1 if none.
    '   nFP:        If non-zero, this is the FlightPlan number which is put
    '               ahead of the messages in listReport.
    '   listReport: Receives the messages.
    '
    ' RETURNS:      Is FlightPlan valid
    '------------------------------------------------------------------------------
    Friend Function ValidateFP(ByVal fp As ListFP.FPListItem, ByRef listAC As List(Of AIFP2.listAC.ACListItem), _
                               ByRef listAP As List(Of AIFP2.listAP.APListItem), ByVal fFSVer As Integer, _
                               ByVal nFP As Integer, ByRef listReport As List(Of String), _
                               ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String), _
                               ByVal bReportMissingAPs As Boolean, ByVal bUpdateList As Boolean) As Boolean

        ' There are two results. fp.Valid records only hard errors: reference number,
        ' registration, level, repeat, a missing or unknown destination, or no legs. The
        ' return value is False for any message at all, warnings included.
        Dim ddeList As DDE = New DDE
        Dim listAPData(APLIST_SIZE - 1) As String
        Dim apli As AIFP2.listAP.APListItem
        Dim bPrevLegTNG As Boolean
        Dim bThisLegTNG As Boolean
        Dim bTimePast As Boolean
        Dim nACListIndex As Integer
        Dim leg As ListFP.FPListItem.Leg
        Dim nDepTime As Integer
        Dim nArrTime As Integer
        Dim nLeg As Integer
        Dim nLegs As Integer
        Dim nDep As Integer
        Dim nArr As Integer
        Dim nPrevDep As Integer
        Dim nACCruise As Integer
        Dim nTNGAvail As Integer = -1
        Dim nRefNo As Integer
        Dim sStr As String
        Dim sDest As String
        Dim sOrig As String
        Dim sLeg As String
        Dim sMsg As String = ""
        Dim nTotalLegs As Integer = 0

        ' Test for Invalid FP Errors that prevent processing

        ' ac REFERENCE NUMBER INVALID, CRUISE MISSING, ETC
        nRefNo = fp.ACRefNo
        ' A negative reference number skips these checks entirely. Only 0 and values above
        ' 65535 are reported as out of range.
        If nRefNo >= 0 Then
            If nRefNo = 0 Then
                sMsg = sMsg & vbCrLf & "Aircraft reference number missing or invalid"
            ElseIf nRefNo > 65535 Then
                sMsg = sMsg & vbCrLf & "Aircraft reference numbers must be between 1 and 65535"
            Else
                nACListIndex = listAC.Count - 1
                Do While nACListIndex >= 0
                    If nRefNo = listAC(nACListIndex).RefNo Then Exit Do
                    nACListIndex -= 1
                Loop
                If nACListIndex < 0 Then _
                    sMsg = sMsg & vbCrLf & "Aircraft reference number not in Aircraft List"
                ' The reference number is recorded as used even when it is not in listAC.
                If listUsedACs IsNot Nothing Then MakeUniqueList_Int(listUsedACs, nRefNo)
            End If
        End If

        ' Reg No > 7 characters or other Validity errors
        sStr = ValidateACReg(fp.ACReg)
        If sStr <> "" Then _
            sMsg = sMsg & vbCrLf & sStr

        ' Activity Level is missing/invalid
        sStr = ValidateLevel(fp.Level)
        If sStr <> "" Then sMsg = sMsg & vbCrLf & sStr

        ' Repeat period is not valid
        If fp.Repeat <= 0 Then _
            sMsg = sMsg & vbCrLf & "Invalid repeat period"

        If fp.Repeat = 10080 Then
            nTNGAvail = 720
        Else
            nTNGAvail = fp.Repeat \ 2
        End If

        ' Valid is decided from the messages collected so far. The IFR/VFR and leg warnings
        ' added later do not change it; only the destination errors and the no-leg case clear
        ' it explicitly.
        If sMsg = "" Then fp.Valid = True Else fp.Valid = False

        ' Mandatory IFR/VFR selection
        If fp.IFR = -1 AndAlso Not bSuppressWarnings Then _
            sMsg = sMsg & vbCrLf & "Invalid IFR/VFR indicator"

        ' Get cruise speed for this FP
        nACCruise = AIFP2.listAC.GetACListItem_RefNo(listAC_Main, fp.ACRefNo).Cruise

        ' Loop through all the LEGs of this FlightPlan
        nLegs = fp.Legs.Count
        ' A single leg is reported but still checked. Zero legs goes to the Else branch
        ' further down.
        If nLegs <= 1 Then
            sMsg = sMsg & vbCrLf & "Insufficient number of legs. (A minimum of two legs is required for a valid flight plan.)"
        End If

        nTotalLegs = nTotalLegs + nLegs

        If nLegs > 0 Then

            ' Set up reference leg terminus values for first leg check
            '---------------------------------------------------------
            leg = fp.Legs(nLegs - 1)
            ' The last leg seeds the previous-leg values, so the first leg is checked against
            ' the arrival of the previous cycle. That arrival is moved back one repeat period:
            ' a last arrival of 1500 with repeat 1440 gives nArr 60.
            bPrevLegTNG = leg.TNG
            sOrig = leg.Dest_ICAO
            nArr = leg.ArrTime - fp.Repeat
            nDep = leg.DepTime
            nPrevDep = nDep
            bTimePast = False

            For nLeg = 0 To nLegs - 1
                '----------------------------------------------------
                ' Get various determining values for testing
                '----------------------------------------------------
                sLeg = vbCrLf & "Leg " & (nLeg + 1).ToString("00") & ": "
                leg = fp.Legs(nLeg)

                '----------------------------------------------------------------
                ' Check and validate destination airport
                '----------------------------------------------------------------
                sDest = leg.Dest_ICAO
                If sDest = "" Then
                    sMsg = sMsg & sLeg & "Destination airport missing"
                    fp.Valid = False
                Else
                    ' Get validity status
                    sStr = ValidateAirport(listAP, sDest, True, False, False, fFSVer, bUpdateList)
                    ' "*" means the code is not in AirportList.dat. An airport held only in
                    ' listAP still passes with a warning; an unknown one fails the plan.
                    If sStr = "*" Then
                        ' AP code not found in AirPortList.dat. ValidateAirport() returns "*" in
                        ' this case. The status may be OK if AP is in our list
                        ' so get index to it and check it out
                        If AIFP2.listAP.GetAPListIndex_ICAO(listAP, sDest) = -1 Then
                            ' Airport is unknown, so the FlightPlan fails
                            fp.Valid = False
                            sMsg = sMsg & sLeg & "Destination airport unknown"
                        ElseIf Not bSuppressWarnings Then
                            ' This AP is known
                            sMsg = sMsg & sLeg & "Destination airport ICA0 invalid"
                        End If
                    Else
                        ' This airports passes the above tests.  Check to see it needs update.
                        listAPData = listAirport.GetAirportData_Des(sStr)  ' This is in AirportList so it should not return nada
                        ' From here on, sDest is the ICAO that AirportList.dat stores for the
                        ' airport, whatever designation was entered.
                        sDest = listAPData(APLIST_ICAO)
                        ' This runs only when listUsedAPs is given and MakeUniqueList_Str
                        ' returns True for this code. So the position and FSX checks run once
                        ' per airport across all plans that share the same listUsedAPs.
                        If Not listUsedAPs Is Nothing AndAlso MakeUniqueList_Str(listUsedAPs, sDest) Then
                            ' This is a new AP.  Check to see if we have good coordinates.
                            If listAPData(APLIST_LAT) = "" Then
                                '=============================
                                ' Miss lat/lon data in listAR:
                                '=============================
                                apli = AIFP2.listAP.GetAPListItem_ICAO(listAP, sDest)
                                ' This is reported only when neither AirportList.dat nor
                                ' listAP has a latitude, and bReportMissingAPs is set.
                                If (apli Is Nothing OrElse apli.Latitude = 0) And bReportMissingAPs Then
                                    ' The missing lat-long message is the last thing we
                                    ' check. Set it if enabled
                                    sMsg = sMsg & sLeg & "No data available for airport """ & sDest & """"
                                End If
                            End If
                            If Not bSuppressWarnings AndAlso fFSVer = FSVER_FSX AndAlso listAPData(APLIST_FLAG_X) = "" Then  ' fFSVer = -1 means not checking
                                '==========================================
                                ' AIRPORT NOT IN FSX BUT IS IN FS9
                                '==========================================
                                sStr = listAPData(APLIST_FLAG_9)
                                ' A FLAG_9 value longer than one character is the FSX code of
                                ' a renamed FS9 airport. The leg's Dest_ICAO and Dest_IATA are
                                ' set to the FSX values, and the change is reported as a
                                ' message.
                                If sStr.Length > 1 Then
                                    leg.Dest_ICAO = sStr
                                    leg.Dest_IATA = listAPData(APLIST_IATA)
                                    sMsg = sMsg & sLeg & "FS9 airport " & sDest & " will be replaced with """ & sStr & """ for FSX"
                                End If
                            End If
                        End If
                    End If
                End If

                ' Bring times of short repeat periods within the period
                If fp.Repeat < 1440 AndAlso fp.Repeat > 0 Then
                    ' Example: repeat 720 turns a departure of 900 into 180. A repeat of 1440
                    ' or more is left alone. A repeat of zero or less is skipped, because
                    ' Integer Mod by zero throws.
                    If leg.DepTime <> INVALID_TIME Then leg.DepTime = leg.DepTime Mod fp.Repeat
                    If leg.ArrTime <> INVALID_TIME Then leg.ArrTime = leg.ArrTime Mod fp.Repeat
                End If
                nDepTime = leg.DepTime
                nArrTime = leg.ArrTime

                ' INVALID_TIME in either field skips all the time checks for this leg.
                If nDepTime = INVALID_TIME Or nArrTime = INVALID_TIME Then
                    '====================================================
                    ' 'MM' INVALID/MISSING START/END TIMES IN EITHER LEG
                    '====================================================
                    If Not bSuppressWarnings Then
                        If nDepTime = INVALID_TIME Then _
                            sMsg = sMsg & sLeg & "Departure time missing or invalid"
                        If nArrTime = INVALID_TIME Then _
                            sMsg = sMsg & sLeg & "Arrival time missing or invalid"
                    End If
                Else

                    ' Set startTime
                    If nLeg = 0 Then nDep = nDepTime
                    bThisLegTNG = leg.TNG

                    ' This runs only when a version is given, raw compile mode is on and the
                    ' leg goes between two different airports. The entered block time may
                    ' exceed the calculated duration by at most 35. For the first leg, sOrig
                    ' is the last leg's destination.
                    If fFSVer <> -1 AndAlso bCompileRaw AndAlso Not bSuppressWarnings AndAlso _
                            ((nArrTime - nDepTime) - CalcDDE(sOrig, sDest, nACCruise, leg.DepTime).Duration > 35 And _
                            sDest <> sOrig) Then

                        '=============================================================
                        ' FP DURATION DONT COMPUTE TO COMPILE CALCULATION IN CURRENT VER
                        '=============================================================
                        sMsg = sMsg & sLeg & "User-specified arrival time >> calculated ETA. Use ""Standard"" compile mode to ensure AI arrives."

                    End If
                    If Not bSuppressWarnings Then
                        ' Repeat / 2 is floating division. A repeat of 121 allows 60.5, so a
                        ' duration of 60 passes and 61 is reported.
                        If fp.Repeat > 0 AndAlso fp.Repeat / 2 < leg.Duration Then
                            '=============================================================
                            ' FP LEG DURATION CANNOT FIT WITHIN FLIGHT PLAN REPEAT
                            '=============================================================
                            sMsg = sMsg & sLeg & "Leg duration too long.  Flight unable to return within repeat period"
                        Else

                            ' A departure must fall inside one repeat period and an arrival
                            ' inside two, because an arrival may spill into the next cycle.
                            If fp.Repeat > 0 AndAlso (nDepTime >= fp.Repeat OrElse nArrTime >= fp.Repeat * 2) Then
                                '==========================================================
                                ' DEP OR ARR TIME CANT OCCUR WITHIN FLT PLAN REPEAT PERIOD
                                '==========================================================
                                sMsg = sMsg & sLeg & "Departure and/or arrival time is/are invalid for the selected repeat period"
                            Else
                                If nArr <> -1 Then
                                    ' Has a setTime error been posted yet?
                                    ' (This is so we don't double post, and also to allow
                                    '  for repeat periods while we're checking continuity)
                                    If Not Time_and_TimeZones.CheckTime2Later(nPrevDep, nDepTime, fp.Repeat, False, True) Then
                                        If bTimePast Then
                                            '=========================================================
                                            ' DEP TIME OF A LEG OCCURS BEFORE DEP TIME OF PREV LEG
                                            '=========================================================
                                            sMsg = sMsg & sLeg & "Departure scheduled before departure of previous leg"
                                        Else
                                            ' nDepTime is before start of 1st leg; slide everything back a repeat period
                                            nArr = nArr - fp.Repeat
                                            bTimePast = True
                                        End If
                                    End If

                                    ' Check dep time after previous arrival time.
                                    If Not (bSuppressWarnings Or Time_and_TimeZones.CheckTime2Later(nArr, nDepTime, fp.Repeat, bPrevLegTNG, (nSit_Minimum >= 0))) Then
                                        '====================================================
                                        ' DEP TIME OF A LEG OCCURS BEFORE ARR TIME OF PREV LEG
                                        '====================================================
                                        sMsg = sMsg & sLeg & "Departure scheduled before "
                                        ' nSit_Minimum of 0 or more is passed to
                                        ' CheckTime2Later and adds "or very close to" to the
                                        ' message.
                                        If nSit_Minimum >= 0 Then sMsg = sMsg & "or very close to "
                                        sMsg = sMsg & "arrival time of previous leg"
                                    End If
                                End If
                            End If

                        End If
                    End If

                End If

                ' Check properties for flight number field
                sStr = ValidateFN(leg.FN.ToString)
                ' FN is numeric here, so only values above 16383 produce a message.
                If sStr <> "" Then
                    '=====================================================
                    ' 'KK' INVALID/MISSING FLIGHT NUMBER
                    '=====================================================
                    sMsg = sMsg & sLeg & sStr
                End If

                ' Check properties for level
                sStr = ValidateAltitude(leg.Alt)
                If sStr <> "" Then
                    '=====================================================
                    ' 'LL' INVALID/MISSING LEVEL (USEREG)
                    '=====================================================
                    sMsg = sMsg & sLeg & sStr
                End If

                If Not bSuppressWarnings Then
                    ' UseFN above 0 selects the flight-number callsign and 0 selects the
                    ' registration. Negative values are reported as invalid.
                    If leg.UseFN > 0 Then
                        If leg.FN = 0 Then
                            '=====================================================
                            ' 'E2' USEREG FLIGHTNUM SELECTED BUT NOT USERNUM
                            '=====================================================
                            sMsg = sMsg & sLeg & "ATC Callsign field is ""F"" but no flight number is specified"
                        End If
                    ElseIf leg.UseFN = 0 Then
                        If fp.ACReg = "" Then
                            '=========================================================
                            ' 'E3' SAME ERROR AS ABOVE IN REVERSE (USEREG AND NO USERNUM)
                            '=========================================================
                            sMsg = sMsg & sLeg & "ATC Callsign field is ""R"" but no aircraft registration number is specified"
                        End If
                    Else
                        sMsg = sMsg & sLeg & "ATC Callsign field is invalid"
                    End If
                End If

                ' Post current values for next leg's checks
                '-----------------------------------------------
                sOrig = sDest
                If nDep = 0 Then nDep = nDepTime
                ' The next leg is checked against this leg's departure plus its stored
                ' Duration, not against its ArrTime.
                nArr = nDepTime + leg.Duration
                bPrevLegTNG = bThisLegTNG
                nPrevDep = nDepTime

            Next

        Else
            sMsg = sMsg & vbCrLf & "This flight plan has no leg data"
            fp.Valid = False

        End If

        ' Final check: the last leg must finish before the first departure comes round again.
        ' Example: repeat 1440, first departure 360, and a last leg departing at 1700 for 120
        ' give nArr 1820. 1820 − 1440 = 380 > 360, so it is reported.
        If Not bSuppressWarnings Then
            '=================================================================
            ' 'EE'OTHER DURATION CHECK.  FP EXCEEDS REPEAT TIME
            '=================================================================
            If nDep < nArr - fp.Repeat Then _
                sMsg = sMsg & vbCrLf & "The total duration of this flight plan exceeds the selected repeat period"

            ' nTotalLegs starts at 0 on every call, so it counts only this plan's legs.
            If nTotalLegs > 100 AndAlso Not bSuppressWarnings Then _
                sMsg = sMsg & vbCrLf & "Too many legs in total (" & CStr(nTotalLegs) & ").  The AI engine does not process flight plans with more than 100 legs (found by experimentation)."

        End If

        ' Report the messages, headed by the flight plan number if given
        If sMsg <> "" Then
            If nFP > 0 Then
                listReport.Add(vbCrLf & "Flight Plan " & nFP.ToString & ":")
                ' Every message starts with vbCrLf. Under a header line the first one is
                ' removed so no blank line follows the header.
                If sMsg.StartsWith(vbCrLf) Then sMsg = sMsg.Substring(2)
            End If
            ' Without a plan number the whole text goes in as a single entry, leading vbCrLf
            ' included.
            listReport.Add(sMsg)
        End If

        ' Return true if NO errors
        Return (sMsg = "")

    End Function
    '--------------------------------------------------------------------------------
    ' Calculate distance, duration, and/or ETA if data is available from an FP editor
    ' cell or will be supplied.
    '   sICAO_Orig: The starting airport ICAO
    '   sICAO_Dest: The ending airport ICAO
    '   nCruise:    The cruise speed. Use < 0 if any data is invalid.
    '   nDepTime:   The departure time
    ' Returns zero values when either airport position is unknown.
    '   
    '--------------------------------------------------------------------------------
    Friend Function CalcDDE(ByVal sICAO_Orig As String, ByVal sICAO_Dest As String, ByVal nCruise As Integer, ByVal nDepTime As Integer) As DDE

        Dim ddeList As DDE = New DDE
        Dim nLat_Dest As Double
        Dim nLon_Dest As Double
        Dim nLat_Orig As Double
        Dim nLon_Orig As Double

        ' AndAlso stops at the first empty code or unknown position, leaving every DDE field
        ' at 0.
        If sICAO_Orig <> "" AndAlso sICAO_Dest <> "" AndAlso _
            AIFP2.listAP.GetAPPosition(listAP_Main, sICAO_Orig, nLat_Orig, nLon_Orig) AndAlso _
            AIFP2.listAP.GetAPPosition(listAP_Main, sICAO_Dest, nLat_Dest, nLon_Dest) Then

            ' Distance and Duration
            '-----------------------

            ddeList = CalcDDE_Direct(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest, nCruise, nDepTime)

        End If

        Return ddeList

    End Function


    '--------------------------------------------------------------------------------
    ' Calculate distance, duration, and/or ETA
    ' Same as above but for direct positions
    '   
    '--------------------------------------------------------------------------------
    Friend Function CalcDDE_Direct(ByVal nLat_Orig As Double, ByVal nLon_Orig As Double, _
                                   ByVal nLat_Dest As Double, ByVal nLon_Dest As Double, _
                                   ByVal nCruise As Integer, ByVal nDepTime As Integer) As DDE

        ' Duration and ETA stay 0 when nCruise is 0 or less. ETA also stays 0 when nDepTime is
        ' negative, such as INVALID_TIME.
        Dim ddeList As DDE = New DDE
        Dim nLeg As Double
        Dim nHdng As Double

        '---------------------------
        ' Get distance traveled
        '---------------------------
        GreatCircle(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest, nLeg, nHdng, False)
        ' CInt rounds to the nearest whole unit. The ETA below is not wrapped into the repeat
        ' period.
        ddeList.Dist = CInt(nLeg * 3437.618199055711)

        ' Duration and/or ETA
        '---------------------------
        If ddeList.Dist >= 0 AndAlso nCruise > 0 Then
            '---------------------------
            ' Get duration
            '---------------------------
            ddeList.Duration = LegDuration(ddeList.Dist, nCruise, IsShortHaul(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest))

            ' Get ETA
            '---------------------------
            If nDepTime >= 0 Then ddeList.ETA = nDepTime + ddeList.Duration

        End If

        '--------------------------------------------------------------
        ' Put answers in DDEList
        '--------------------------------------------------------------
        Return ddeList

    End Function


    '--------------------------------------------------------------------------------
    ' Calculates the distance between two airports, -1 if a position is unknown
    '   
    '--------------------------------------------------------------------------------
    Friend Function DistanceBetweenAirports(ByVal sICAO_Orig As String, ByVal sICAO_Dest As String) As Integer

        Dim nLat_Dest As Double
        Dim nLon_Dest As Double
        Dim nLat_Orig As Double
        Dim nLon_Orig As Double
        Dim nLeg As Double
        Dim nHdng As Double

        If listAP.GetAPPosition(listAP_Main, sICAO_Orig, nLat_Orig, nLon_Orig) AndAlso _
            AIFP2.listAP.GetAPPosition(listAP_Main, sICAO_Dest, nLat_Dest, nLon_Dest) Then

            '---------------------------
            ' Get distance traveled
            '---------------------------
            GreatCircle(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest, nLeg, nHdng, False)
            ' 10800 / π = 3437.7467… is the number of minutes of arc in one radian, so an arc
            ' of 0.01 rad gives 34.
            Return CInt(nLeg * 3437.7467707849396)
        Else
            ' -1, not 0, marks an unknown position here, whereas CalcDDE returns zeros.
            Return -1
        End If

    End Function

    '------------------------------------------------------------------------------
    ' Is leg considered short haul?  (USE SECTORS)
    '------------------------------------------------------------------------------
    Friend Function IsShortHaul(ByVal nLat_Orig As Double, ByVal nLon_Orig As Double, _
        ByVal nLat_Dest As Double, ByVal nLon_Dest As Double) As Boolean

        Dim nSector As Integer
        Dim nSector2 As Integer
        Dim nLatD As Integer
        Dim nLonD As Integer

        ' Short haul means the two airports are in the same or adjacent sectors in both
        ' directions, with the longitude bands counted as wrapping round.
        nSector = CInt(SectorFromPosition(nLat_Orig, nLon_Orig))
        nSector2 = CInt(SectorFromPosition(nLat_Dest, nLon_Dest))

        ' nLatD is taken from the low 16 bits, which hold the longitude band (0 to 384). A
        ' difference of 383 or more means the two points are in the first and last bands, on
        ' either side of the ±180° meridian.
        nLatD = Math.Abs((nSector2 And 65535) - (nSector And 65535))
        ' nLonD comes from the high 16 bits, which hold the latitude band (0 to 256). A
        ' difference of 255 or more only occurs between the two ends of that range.
        nLonD = Math.Abs((nSector2 >> 16) - (nSector >> 16))

        '---------------------------
        ' Choose right interval duration averages
        '---------------------------
        Return (nLatD <= 1 Or nLatD >= 383) AndAlso (nLonD <= 1 Or nLonD >= 255)

    End Function

    '------------------------------------------------------------------------------
    ' Makes global World Sector ID.  (Old FS format)
    '------------------------------------------------------------------------------
    Friend Function SectorFromPosition(ByRef nLat As Double, ByRef nLon As Double) As UInteger
        ' Positions are in radians. (π/2 − lat) × 81.487… runs from 0 to 256 and goes in the
        ' high 16 bits. (π + lon) × 61.115… runs from 0 to 384 and goes in the low 16 bits.
        ' Example: lat 0, lon 0 gives 128 and 192, so 128 × 65536 + 192 = 8388800.
        Return (CUInt(Fix((Math.PI / 2 - nLat) * 81.48733086305042)) << 16) + CUShort(Fix((Math.PI + nLon) * 61.11549814728781))
    End Function

    '------------------------------------------------------------------------------
    ' Given distance, cruise, and long/short haul nature, find leg duration in
    ' minutes.  (This calculation is all that is different for the current version.)
    '------------------------------------------------------------------------------
    Friend Function LegDuration(ByVal nDist As Integer, ByVal nCruise As Integer, ByVal fShortHaul As Boolean) As Integer

        ' The cruise speed is first rounded down to an even number, so 451 and 450 give the
        ' same duration. Short haul adds 25 minutes beyond the first tenth of the cruise speed
        ' in distance. Long haul adds a flat 30.
        Dim nDistance_Short As Double
        Dim nDuration As Double

        ' Round the cruise speed down to an even value
        nCruise = (nCruise \ 2) * 2

        If (fShortHaul) Then
            ' Short haul
            nDistance_Short = 0.1 * nCruise
            ' Below this threshold the result does not depend on distance: (0.1 × cruise) /
            ' cruise × 40 + 15 is always 19 minutes.
            If (((nDistance_Short > nDist))) Then
                nDuration = ((nDistance_Short) / nCruise * 40 + 15)
            Else
                ' Example: cruise 450 and distance 200 give a threshold of 45, so (200 − 45) /
                ' 450 × 60 + 25 = 45.67.
                nDuration = ((nDist - nDistance_Short) / nCruise * 60 + 10 + 15)
            End If
        Else
            ' Long haul
            nDuration = (nDist / nCruise) * 60 + 15 + 15
        End If

        ' Long haul example: 1000 at cruise 450 gives 1000 / 450 × 60 + 30 = 163.33. CInt
        ' rounds to the nearest whole number, halves to even, so 45.67 becomes 46 and 163.33
        ' becomes 163.
        Return CInt(nDuration)

    End Function

    '------------------------------------------------------------------------------
    '   OUTPUT MSG OVERLOADS
    '------------------------------------------------------------------------------
    Friend Sub OutputMsg(ByRef sMsg As String)
        ' Text of up to 512 characters always goes to a message box. Longer text goes through
        ' OutputLongMsg, whose length test then sends it to the report.
        If sMsg.Length > 512 Then
            OutputLongMsg(sMsg, "", AIFP_NAME, Nothing, Nothing, "")
        Else
            MsgBox(sMsg)
        End If
    End Sub

    Friend Sub OutputMsg(ByRef listMsg As List(Of String))
        OutputListMsg(listMsg, "", AIFP_NAME, Nothing, Nothing, "")
    End Sub

    '------------------------------------------------------------------------------
    '   OUTPUT MSG ROUTINES CALLED BY THE ABOVE OVERLOADS
    '       sTitleBar is the AIFP function name
    '------------------------------------------------------------------------------
    Friend Sub OutputLongMsg(ByRef sMsg As String, ByRef sTitle As String, ByRef sTitleBar As String, _
                             ByRef listMissingACs_RefNo As List(Of Integer), ByRef listMissingAPs As List(Of String), ByRef sAP As String)

        ' sTitleBar is the AIFP Tool (Compile, Traffic Editor) the generates the msg.
        '
        '   Msg has no empty line and length <= 256     Msg Box
        '   Otherwise                                   Display in Report

        Dim listMsg As New List(Of String) ' This routine works only on lists.

        ' Messages shorter than five characters are dropped.
        If sMsg.Length < 5 Then Exit Sub

        ' Since a short msg is listed as a long one sometimes, must test here for short msgs:
        ' i.e.  does it contain an empty line.
        If sMsg.Substring(4).IndexOf(vbCrLf & vbCrLf) >= 0 OrElse sMsg.Length > LONG_MSG_LENGTH Then

            ' A blank line after the first four characters, or more than LONG_MSG_LENGTH
            ' characters, sends the text to the report window. The first four characters are
            ' skipped in the blank-line search, so a leading blank line on its own does not
            ' count.
            AddStringToList(sMsg, listMsg)
            Report.ShowReport(listMsg, sTitle, sTitleBar, listMissingACs_RefNo, listMissingAPs, sAP)

        ElseIf sMsg.Length > 5 Then
            If sTitle <> "" Then
                MsgBox(sTitle & vbCrLf & sMsg)
            Else
                ' Without a title, the message box leaves out the same first four characters
                ' that the blank-line test skipped.
                MsgBox(sMsg.Substring(4))
            End If
        End If

    End Sub

    Friend Sub OutputListMsg(ByRef listMsg As List(Of String), ByRef sTitle As String, ByRef sTitleBar As String, _
                ByRef listMissingACs_RefNo As List(Of Integer), ByRef listMissingAPs As List(Of String), ByRef sAP As String)
        Dim sResult As String

        ' Output a message for a list msg.
        '   listMsg.Count <= 5         Msg Box
        '   listMsg.Count > 5          Display in Report

        If listMsg.Count < 1 Then Exit Sub

        ' More than five lines go to the report. Up to five are joined into one message box
        ' under the title.
        If listMsg.Count > 5 Then
            Report.ShowReport(listMsg, sTitle, sTitleBar, listMissingACs_RefNo, listMissingAPs, sAP)

        Else
            sResult = sTitle
            If sResult <> "" Then sResult = sResult & vbCrLf

            AddListToString(listMsg, sResult)

            MsgBox(sResult)

        End If
    End Sub

    '------------------------------------------------------------------------------
    ' CHECK [FLTSIM.X] USED SO FAR IN AN AIRCRAFT.CFG FILE
    '------------------------------------------------------------------------------ 
    Friend Function NextFltSimItem(ByVal listAircraftcfg As List(Of String), ByRef iFltSim As Integer) As Integer

        ' Returns one more than the highest [fltsim.N] number, or 0 when there is none;
        ' sections 0, 1 and 3 give 4. iFltSim receives FindCfgSectionEnd for the last
        ' [fltsim.] header found, or 0 when there is none.
        Dim i As Integer
        Dim nFltSimItem As Integer
        Dim nMaxFltSimItem As Integer = -1

        iFltSim = 0
        For i = 0 To listAircraftcfg.Count - 1
            If listAircraftcfg(i).StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) Then
                iFltSim = FindCfgSectionEnd(listAircraftcfg, i)
                nFltSimItem = MakeInt((listAircraftcfg(i) & " ").Substring(8), "An aircraft.cfg [fltsim.x] entry")
                If nFltSimItem > nMaxFltSimItem Then nMaxFltSimItem = nFltSimItem
            End If
        Next

        Return nMaxFltSimItem + 1

    End Function

    '------------------------------------------------------------------------------
    ' Selects a single aircraft from the specified list
    '------------------------------------------------------------------------------ 
    Friend Function SelectSingleAircraftFolder(ByVal listSelectedAC As List(Of String)) As Boolean

        ' listSelectedAC is passed ByVal, but it is a reference type, so the caller's list is
        ' cleared and refilled here. Only the first tree selection is kept.
        Do While listSelectedAC.Count <> 1

            listSelectedAC.Clear()
            TreeView.Initialize()
            TreeView.bTree_Path = True
            TreeView.bCheckboxes = True
            TreeView.bFolders = True
            TreeView.sTitle = "Select Target Aircraft Folder"
            TreeView.sBtnGo = "Continue"
            TreeView.pQualify_Dir = AddressOf AircraftCfg.IsAircraftFolder

            If fTargetFSVer = FSVER_FS9 Then
                TreeView.sOpenAtPath = sPath_FS9 & "\Aircraft"
            Else
                If sLastSimObjectsFolder <> "" Then
                    TreeView.sOpenAtPath = sLastSimObjectsFolder
                Else
                    TreeView.sOpenAtPath = sPath_FSX & "\SimObjects"
                End If
            End If

            TreeView.ShowTree()

            If TreeView.listSelected.Count > 0 Then listSelectedAC.Add(TreeView.listSelected(0))

            ' An empty selection ends the loop and the function returns False.
            If listSelectedAC.Count = 0 Then
                Exit Do
            ElseIf listSelectedAC.Count > 1 Then
                MsgBox("Please select only one title")
            End If

        Loop

        ' For FSX, the folder of the chosen item is remembered and used as the starting folder
        ' of the next dialog.
        If listSelectedAC.Count = 1 Then
            ' Save current folder
            If fTargetFSVer = FSVER_FSX Then sLastSimObjectsFolder = GetFileFolder(listSelectedAC(0))
            Return True
        Else
            Return False
        End If


    End Function


    '------------------------------------------------------------------------------
    ' Sets up the listMissingACs (see MissingACs.vb for msg text edit
    '------------------------------------------------------------------------------
    Friend Sub FillMissingACsList()

        Dim listPaintSchemes As New List(Of String)
        Dim listFPsWith As New List(Of String)
        Dim ma As MissingAC
        Dim i As Integer
        Dim ii As Integer
        Dim lACRefNo As Integer
        Dim ac As listAC.ACListItem
        Dim fp As ListFP.FPListItem

        ' The list is rebuilt from scratch. ma.Index is the position in listAC_Main, which
        ' FindInMissingACsList looks up.
        listMissingACs.Clear()

        For i = 0 To listAC_Main.Count - 1
            ' Put all ACs that have no installed path into listMissingACs
            ac = listAC_Main(i)
            If ac.Path = "" Then
                ' Insert next missing AC
                ma = New MissingAC
                ma.Title = ac.Title
                ma.RefNo = ac.RefNo
                ma.Cruise = ac.Cruise
                ma.Index = i
                ma.RepaintAvailable = FolderExists(sFolder_Repaints & "\" & ac.Title, False)

                ' Get AC custom regs
                lACRefNo = listAC.GetACListItem_Title(listAC_Main, ac.Title).RefNo
                listPaintSchemes.Clear()

                For Each fp In listFP_Main
                    If fp.ACRefNo = lACRefNo AndAlso fp.ACReg <> "" Then
                        MakeUniqueList_Str(listPaintSchemes, fp.ACReg)
                    End If
                Next

                If listPaintSchemes.Count > 0 Then
                    ' Walking backwards and prepending keeps the first-seen order:
                    ' registrations A and B give ", A, B" and then "  (A, B)".
                    For ii = listPaintSchemes.Count - 1 To 0 Step -1
                        ma.RegNos = ", " & listPaintSchemes(ii) & ma.RegNos
                    Next
                    ma.RegNos = "  (" & ma.RegNos.Substring(2) & ")"
                End If

                listMissingACs.Add(ma)

            End If
        Next

    End Sub

    '----------------------------------------------------------------------------------
    ' Finds if a given repaint is still on the list
    '----------------------------------------------------------------------------------
    Friend Function FindInMissingACsList(ByVal iIndex As Integer) As Integer
        ' Returns -1 when no item has that index, because a completed For … Step -1 leaves i
        ' at -1.
        Dim i As Integer
        For i = listMissingACs.Count - 1 To 0 Step -1
            If listMissingACs(i).Index = iIndex Then Exit For
        Next
        Return i
    End Function

    '----------------------------------------------------------------------------------
    ' Sees of a new repaint was installed.  This would add an element to listRepaintZips
    '----------------------------------------------------------------------------------
    Friend Function NewRepaints() As Boolean

        ' listRepaintZips caches the last ordered listing of *.zip files. At the first name
        ' that differs (case-sensitive), the cached tail is dropped and every name from there
        ' on is appended. A shorter listing whose start matches changes nothing and returns
        ' False.
        Dim bNew As Boolean = False
        Dim i As Integer = 0
        Dim sR As String

        If FolderExists(sFolder_Repaints, False) Then
            For Each sR In My.Computer.FileSystem.GetFiles(sFolder_Repaints, FileIO.SearchOption.SearchTopLevelOnly, "*.zip")

                If i >= listRepaintZips.Count OrElse Not sR.Equals(listRepaintZips(i)) Then
                    bNew = True
                    If i < listRepaintZips.Count Then listRepaintZips.RemoveRange(i, listRepaintZips.Count - i)
                End If
                If bNew Then listRepaintZips.Add(sR)
                i += 1

            Next
        End If

        Return bNew

    End Function


    '-----------------------------------------------------------------------------------------------------------------------
    ' Fills the repaint data of the listMissingACs elements from the [Repaints] section
    ' and, if requested, unpacks archives found in the repaint folder
    '-----------------------------------------------------------------------------------------------------------------------
    Friend Function ScanRepaints(ByVal bUnpack As Boolean) As Boolean

        Dim bRepaintInfoReceived As Boolean
        Dim bFound As Boolean
        Dim bNeedArchive As Boolean
        Dim nIndex As Integer
        Dim ma As MissingAC


        ' Each [Repaints] entry is keyed by title and holds up to five "|"-separated parts:
        ' title in archive, archive name, fltsim file, source and URL.
        Dim nRepaintsCfg As Integer = FindCfgSection(listCfg, 0, "[Repaints]")

        Dim sLine As String

        For nIndex = 0 To listMissingACs.Count - 1
            ma = listMissingACs(nIndex)
            sLine = GetCfgItem(listCfg, nRepaintsCfg, ma.Title)

            Dim sArr() As String = Split(GetCfgItem(listCfg, nRepaintsCfg, ma.Title), "|")

            ' A missing entry splits into one empty string and leaves the item's repaint
            ' fields unchanged.
            If sArr.Length > 0 AndAlso (sArr(0) <> "" Or sArr.Length > 1) Then
                ma.TitleInArchive = sArr(0).Trim
                If sArr.GetUpperBound(0) >= 2 Then ma.FltSimFile = sArr(2).Trim
                If sArr.GetUpperBound(0) >= 1 Then ma.ArchiveName = sArr(1).Trim
                If sArr.GetUpperBound(0) >= 3 Then ma.GetFrom = sArr(3).Trim
                If sArr.GetUpperBound(0) >= 4 Then ma.URL = sArr(4).Trim
            End If

            ' The function returns True when any missing aircraft has a URL.
            bRepaintInfoReceived = bRepaintInfoReceived Or ma.URL <> ""

            bFound = FolderExists(sFolder_Repaints & "\" & ma.Title, False)
            ' ArchiveAvailable means the named archive file exists in the repaint folder.
            ' Unpacking happens only when bUnpack is set, and the folder test is then
            ' repeated.
            bNeedArchive = ma.ArchiveName <> "" AndAlso FileExists(sFolder_Repaints & "\" & ma.ArchiveName, False)
            If bNeedArchive And bUnpack Then

                MissingACs.UnpackArchive(nIndex, False)
                bFound = FolderExists(sFolder_Repaints & "\" & ma.Title, False)

            End If

            ma.RepaintAvailable = bFound
            ma.ArchiveAvailable = bNeedArchive

            ' Writing the item back keeps the list current whether MissingAC is a class or a
            ' structure.
            listMissingACs(nIndex) = ma

        Next

        Return bRepaintInfoReceived

    End Function

    '----------------------------------------------------------------------------------
    '   Sees if there has been any changes to current lists that have not been saved
    '----------------------------------------------------------------------------------
    Friend Function CheckForChanges(ByVal sMsg As String) As Boolean

        ' True means nothing is unsaved or the user agreed to discard the changes. With an
        ' empty sMsg no question is asked, so unsaved changes give False.
        Dim bStatus As Boolean = Not (bFPListChanged Or bACListChanged Or bLGListChanged)

        If (Not bStatus) And sMsg <> "" Then
            If MsgBox("You have changes that have not been saved.  " & sMsg & " anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The flags are cleared and the editor is told, so later checks do not ask
                ' again.
                bFPListChanged = False
                bACListChanged = False
                bLGListChanged = False
                FPEditor.FPListChanged(0, False, -1)
                FPEditor.ACListChanged(0, False, -1)
                FPEditor.LGListChanged(0, False, -1)
                bStatus = True
            End If
        End If

        Return bStatus

    End Function

    '----------------------------------------------------------------------------------
    ' Check installed aircraft for duplicated titles. Report if a dupe is found.
    '----------------------------------------------------------------------------------
    Friend Sub CheckDuplicateACs(ByVal fFSVer As Integer)

        ' Titles are compared case-insensitively and each duplicated title is listed once.
        ' When no installed aircraft are found, nothing is shown.
        Dim i As Integer
        Dim j As Integer
        Dim listACTitles_Dupes As New List(Of ACFileItem)
        Dim listDupeTitles As New List(Of String)
        Dim sTitles As String

        CollectAircraft.MakeAircraftList(Nothing, fFSVer, listACTitles_Dupes)

        If listACTitles_Dupes.Count > 0 Then

            For i = 0 To listACTitles_Dupes.Count - 1
                For j = i + 1 To listACTitles_Dupes.Count - 1
                    If listACTitles_Dupes(j).Title.Equals(listACTitles_Dupes(i).Title, StringComparison.OrdinalIgnoreCase) Then
                        MakeUniqueList_Str(listDupeTitles, listACTitles_Dupes(i).Title)
                        Exit For
                    End If
                Next
            Next

            ' Output list of dupe titles
            If listDupeTitles.Count > 0 Then
                sTitles = ""
                For i = 0 To listDupeTitles.Count - 1
                    sTitles = sTitles & vbCrLf & listDupeTitles(i)
                Next
                MsgBox("The following installed aircraft titles are duplicated: " & sTitles)
            Else
                MessageBox_NonModal.MsgBox_NonModal("No duplicates found", 0, CONFIRM_MSG_DURATION, False)
            End If

        End If


    End Sub

    '----------------------------------------------------------------------------------
    '   Checks for titles or texture files for missing aircraft
    '   
    '   ON INPUT:   fFSVer has a version value, listMissingTextures is set to not nothing
    '   ON OUTPUT:  Data added to title and texture lists
    '----------------------------------------------------------------------------------
    Friend Sub CheckMissingACs(ByRef listMissingACTitles As List(Of String), ByRef listMissingTextures As List(Of String), ByVal fFSVer As Integer)

        ' Pass Nothing for either list to skip that check. A title that is not installed goes
        ' to the title list; an installed title whose texture folder is missing goes to the
        ' texture list.
        Dim ac As ACFileItem
        Dim listAircraftcfg As New List(Of String)
        Dim listACTitles As New List(Of ACFileItem)
        Dim sFolder As String
        Dim sTexture As String
        Dim sTitle As String
        Dim i As Integer

        CollectAircraft.MakeAircraftList(Nothing, fFSVer, listACTitles)

        For i = 0 To listAC_Main.Count - 1
            sTitle = listAC_Main(i).Title
            ac = CollectAircraft.GetACFileItem(sTitle, listACTitles)
            If ac.Folder = "" Then
                If listMissingACTitles IsNot Nothing Then MakeUniqueList_Str(listMissingACTitles, sTitle)
            Else
                If listMissingTextures IsNot Nothing Then
                    sFolder = ac.Folder
                    ' Get the aircraft.cfg file and the texture folder of this title
                    AircraftCfg.GetAircraftCfgByPath(sFolder, listAircraftcfg)
                    sTexture = AircraftCfg.GetAIDataItem(listAircraftcfg, sTitle, "texture")
                    ' The folder is "texture" or "texture.<value>": a texture value of "ABC"
                    ' means "texture.ABC" inside the aircraft folder.
                    If sTexture <> "" Then sTexture = "." & sTexture
                    sTexture = "texture" & sTexture
                    If Not FolderExists(sFolder & "\" & sTexture, False) Then
                        listMissingTextures.Add(sTexture & " (" & sTitle & ")")
                    End If
                End If
            End If
        Next

    End Sub

    '----------------------------------------------------------------------------------
    ' Opens AirportEditor and updates indices
    '----------------------------------------------------------------------------------
    Friend Sub OpenAirportEditor(ByRef listAPs As List(Of String))
        AirportEditor.Open(listAPs)
        ' listAirportList can change while in AirportEditor
        listAirport.MakeAirportIndicesLists()
    End Sub

    Friend Sub OpenAirportEditor(ByVal sAP As String)
        Dim listAPs As New List(Of String)
        listAPs.Add(sAP)
        OpenAirportEditor(listAPs)
    End Sub
    
    '--------------------------------------------------------------------------------------
    ' Does some standard positive-integer checks on text box control values
    '--------------------------------------------------------------------------------------
    Friend Sub UserInput_Integer_Positive_Checked_Menu(ByVal tb As ToolStripTextBox, ByRef nSave As Integer, ByRef bChecked As Boolean, ByVal sName As String)

        ' Obtain value
        Dim nValue As Integer = MakeInt(tb.Text(), "*")

        ' Check validity
        If nValue > 0 Then
            ' The sign records the checkbox: checked stores the value and unchecked stores its
            ' negative. A value of 0 or less is refused and nSave is left unchanged.
            nSave = CInt(IIf(bChecked, nValue, -nValue))
        Else
            MsgBox(sName & " must be a positive whole number")
            tb.Focus()
        End If
    End Sub


    '--------------------------------------------------------------------------------------
    ' Lets the user select aircraft and runs the given traffic file function on them
    '--------------------------------------------------------------------------------------
    Friend Sub HandleTrafficFileFunctions(ByVal fFunction As Integer)

        Dim listAC_Candidates As New List(Of ACFileItem)

        listAC_Candidates = CollectAircraft.Open("Aircraft to be Checked", False, SelectionMode.MultiExtended, False)
        ' Nothing runs when the user selects no aircraft.
        If listAC_Candidates.Count > 0 Then TrafficFiles.DoTrafficFiles(fFunction, listAC_Candidates, Nothing)

    End Sub


    Friend Sub CheckVisit(ByVal sICAO As String)

        ' A designation found in listAP_Main is replaced by its ICAO. An unknown code is
        ' passed on as entered.
        If sICAO <> "" Then
            Dim nAPIndex As Integer = listAP.GetAPListIndex_Des(listAP_Main, sICAO)
            If nAPIndex >= 0 Then
                sICAO = listAP.GetAPListItem_Index(listAP_Main, nAPIndex).ICAO
            End If
        End If

        ' Run the OpenSelectAirport routine if nothing is selected
        If sICAO = "" Then sICAO = listAP.OpenSelectAirport()

        If sICAO <> "" Then TrafficFiles.DoTrafficFiles(TRAFFIC_CHECKVISIT, Nothing, sICAO)

    End Sub

    ''' <summary>
    ''' One search criterion. A Field of "" means any field, and "*" or "**" lists every
    ''' section. And_ marks a criterion that combines with the next one.
    ''' </summary>
    Private Structure seek
        Friend Field As String
        Friend Match As String
        Friend And_ As Boolean
    End Structure

    ''' <summary>
    ''' The result of CalcDDE: distance, duration and ETA. Zeros mean the value was not
    ''' computed.
    ''' </summary>
    Public Class DDE
        Public Dist As Integer
        Public Duration As Integer
        Public ETA As Integer

        Public Sub New()
            Dist = 0
            Duration = 0
            ETA = 0
        End Sub

    End Class

    Friend Delegate Function OnGo(ByRef listAC_Candidates As List(Of Object), ByRef indices As List(Of Integer)) As Boolean

    '------------------------------------------------------------------------------------------------------
    ' Choose from selection(s) - in a an extract from the aircraftList
    '
    ' RETURNS:  The result of processOnGo, or False if nothing was searched for.
    ' INPUT:
    '   sTitle_Dialog:      The tile at the top of the dialog form if other than ""
    '   sTitle_btnGo:       The description of the action to be taken if other than ""
    '   pLocation:          Location of the top l/h corner of the dialog box
    '   bStayOpen:          Return to Selection list after completion of action (could be discontinued)
    '   listAC_Candidates:  Cleared here.  It is re-filled with ac file items one at a time.  
    '   processOnGo:        Called whe User select sTitle_btnGo
    '   
    '------------------------------------------------------------------------------------------------------
    Friend Function ListOfSelectedACs(ByVal sTitle_Dialog As String, ByVal sTitle_btnGo As String, ByVal pLocation As Point, _
                              ByVal bStayOpen As Boolean, ByRef listAC_Candidates As List(Of Object), ByVal sSearchString As String, _
                              ByRef processOnGo As OnGo) As Boolean

        ' The Replace below joins every line that ends in a space before vbCrLf, so only the
        ' blank-line breaks remain.
        Const sPrompt As String = "Please enter search criteria in the form:" & vbCrLf & vbCrLf & _
                   "  aircraft.cfg [fltsim.x] field name= desired value" & vbCrLf & vbCrLf & _
                   "No need for quotes. Multiple criteria may be entered separated by ""|"".  You may " & vbCrLf & _
                   "also enter just the desired value to be found, in which case all fields in the [fltsim] " & vbCrLf & _
                   "block will be scanned. An entry of ""*"" will list all installed repaints.  (For FSX, only " & vbCrLf & _
                   "the primary aircraft folder is checked.  For all folders, preface the entry with ""&&"".)"

        Dim listSelectedACs As New List(Of String)
        Dim listIndices As List(Of Integer)
        Dim kSearch As seek() = Nothing
        Dim bDone As Boolean = False


        ' bDone is never set, so the loop ends only through Return: on empty input, or with
        ' processOnGo's result after the dialog. A search with no hits clears sSearchString so
        ' the user is asked again.
        Do Until bDone


            ' Set up the search string for the New search for aircraft function
            If sSearchString = "" Then
                sSearchString = InputBox(sPrompt.Replace(" " & vbCrLf, " ") & vbCrLf & vbCrLf)
                If sSearchString = "" Then Return False
            End If

            ' Request the user to select a repaint from those found here
            listSelectedACs = NewSearch_Aircraft(sSearchString, listAC_Candidates, pLocation)

            ' listSelected will have one item and listAC_Candidates will have the data
            If listAC_Candidates.Count > 0 Then

                listIndices = SelectFromList.Open(sTitle_Dialog, listSelectedACs, listAC_Candidates, sTitle_btnGo, _
                                             "", sPrompt, SelectionMode.One, pLocation, bStayOpen, sSearchString, _
                                             AddressOf NewSearch_Aircraft, processOnGo)

                ' processOnGo receives the candidates as the dialog left them. The dialog also
                ' gets NewSearch_Aircraft so it can run further searches.
                Return processOnGo(listAC_Candidates, listIndices)
            Else
                sSearchString = ""
            End If

        Loop

        Return bDone

    End Function

    '--------------------------------------------------------------------------------------------------------------------------
    '   Searches for match to sSearchString in an aircraft.cfg file and returns list of matches
    ' RETURNS:  A sorted list of the titles found.
    '   listAC_Candidates   Returned.  It is re-filled with ac file items parallel to the returned list
    '   pLocation:          Location of the top l/h corner of the dialog box (not used)
    '--------------------------------------------------------------------------------------------------------------------------
    Private Function NewSearch_Aircraft(ByVal sSearchString As String, ByRef listAC_Candidates As List(Of Object), ByVal pLocation As Point) As List(Of String)

        ' Criteria are separated by "|". "field=value" compares one [fltsim] field. A bare
        ' value is looked for in every line of the section. "*" or "**" on its own lists every
        ' section.
        Dim bKnownField As Boolean
        Dim bFound As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim listAircraftCFG As New List(Of String)
        Dim listSelected As New List(Of String)
        Dim listAircraftFolders As New List(Of String)
        Dim acfi As ACFileItem
        Dim kSearch As seek() = Nothing
        Dim bWildcard As Boolean = False
        Dim sSearches() As String = Split(sSearchString, "|")
        Dim sFolder As String

        ' Set up the search
        '------------------------
        If sSearches(0).Trim <> "" Then
            ReDim kSearch(sSearches.GetUpperBound(0))

            For i = 0 To kSearch.Count - 1
                bWildcard = bWildcard Or sSearches(i).StartsWith("&")
                If sSearches(i).IndexOf("=") >= 0 Then
                    kSearch(i).Field = GetCfgVarName(sSearches(i))
                    bKnownField = True
                    ' Three friendly names map to aircraft.cfg fields, and their values are
                    ' matched as substrings by wrapping them in "*". Other field names match
                    ' exactly unless the user adds "*".
                    If kSearch(i).Field.Equals("Callsign", StringComparison.OrdinalIgnoreCase) Then
                        kSearch(i).Field = "atc_airline"
                    ElseIf kSearch(i).Field.Equals("Airline", StringComparison.OrdinalIgnoreCase) Then
                        kSearch(i).Field = "ui_variation"
                    ElseIf kSearch(i).Field.Equals("ICAO", StringComparison.OrdinalIgnoreCase) Then
                        kSearch(i).Field = "atc_parking_codes"
                    Else
                        bKnownField = False
                    End If
                    kSearch(i).Match = GetStringValue(sSearches(i), True)
                    If bKnownField Then
                        If Not kSearch(i).Match.StartsWith("*") Then kSearch(i).Match = "*" & kSearch(i).Match
                        If Not kSearch(i).Match.EndsWith("*") Then kSearch(i).Match = kSearch(i).Match & "*"
                    End If
                    ' A value starting with "&" sets And_ and loses the "&".
                    kSearch(i).And_ = kSearch(i).Match.StartsWith("&")
                    If kSearch(i).And_ Then kSearch(i).Match = (kSearch(i).Match & " ").Substring(1).Trim
                Else
                    If sSearches(i).Equals("*") Or sSearches(i).Equals("**") Then
                        kSearch(i).Field = sSearches(i)  'listAircraftFolders accepts only "*" or proper ac paths
                    Else
                        kSearch(i).Field = ""
                        kSearch(i).Match = sSearches(i).Trim
                    End If
                End If
            Next
        End If

        ' Both lists are cleared first, so a search that finds nothing returns empty lists
        ' rather than the previous results.
        listAC_Candidates.Clear()
        listSelected.Clear()

        If Not kSearch Is Nothing Then

            ' Scan every aircraft.cfg file in acceptable folders for repaints to be selected
            If AircraftCfg.GetAllAircraftFolders(listAircraftFolders, Not fTargetFSVer = FSVER_FSX Or sLastSimObjectsFolder = "", False, fTargetFSVer) Then

                For Each sFolder In listAircraftFolders
                    AircraftCfg.GetAircraftCfgByPath(sFolder, listAircraftCFG)
                    For i = 0 To listAircraftCFG.Count - 1
                        ' If [fltsim.nn] section is found, check to see if it matches a criteria in the kSearch array
                        If listAircraftCFG(i).StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) Then
                            For j = 0 To kSearch.Count - 1
                                If kSearch(j).Field = "*" Then
                                    bFound = True
                                ElseIf kSearch(j).Field <> "" Then
                                    bFound = Match(GetCfgItem(listAircraftCFG, i, kSearch(j).Field), kSearch(j).Match)
                                Else
                                    For k = i To FindCfgSectionEnd(listAircraftCFG, i)
                                        bFound = Match(GetStringValue(listAircraftCFG(k), True), kSearch(j).Match)
                                        If bFound Then Exit For
                                    Next
                                End If
                                If bFound Then
                                    If Not kSearch(j).And_ Or _
                                       (j = kSearch.Count - 1 OrElse Not kSearch(j + 1).And_) Then
                                        ' If we have a match, add it to the sorted lists
                                        '--------------------------------
                                        acfi = New ACFileItem : acfi.Title = GetCfgItem(listAircraftCFG, i, "title") : acfi.Folder = sFolder : acfi.Cruise = AircraftCfg.GetCruiseSpeed(listAircraftCFG)
                                        ' listSelected is kept sorted and listAC_Candidates is
                                        ' kept parallel to it. A title that is already present
                                        ' ends the search in this section.
                                        k = listSelected.BinarySearch(acfi.Title)
                                        If k < 0 AndAlso 0 - k < listSelected.Count AndAlso listSelected(0 - k).Equals(acfi.Title, StringComparison.OrdinalIgnoreCase) Then
                                            k = -k
                                        End If
                                        If k >= 0 Then
                                            Exit For
                                        End If
                                        ' k Xor -1 is the bitwise complement. BinarySearch
                                        ' returns the complement of the insertion point when
                                        ' nothing is found, so -3 becomes 2.
                                        k = k Xor -1
                                        listSelected.Insert(k, acfi.Title)
                                        listAC_Candidates.Insert(k, acfi)
                                        ' Each section adds at most one entry; once a
                                        ' criterion is accepted, the remaining ones are not
                                        ' tried.
                                        Exit For
                                    End If
                                    If kSearch(j).And_ Then
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next
            End If
        End If
        Return listSelected

    End Function

    Private Function Match(ByVal sValue As String, ByVal sMatch As String) As Boolean

        ' Patterns: "*" matches everything. A pattern with no "*" is compared
        ' case-insensitively with the trimmed value. "*x*" means contains, "*x" means ends
        ' with, and "x*" means starts with; "**" contains the empty string and so matches
        ' everything. The "*" test comes first because Substring(1, Length − 2) would throw
        ' for a single "*". Example: "*737*" matches "Boeing 737-800".
        If Not sMatch.Equals("*") AndAlso Not ((sMatch.IndexOf("*") < 0 AndAlso sValue.Trim.Equals(sMatch, StringComparison.OrdinalIgnoreCase)) OrElse _
            (sMatch.StartsWith("*") AndAlso sMatch.EndsWith("*") AndAlso sValue.IndexOf(sMatch.Substring(1, sMatch.Length - 2), StringComparison.OrdinalIgnoreCase) >= 0) OrElse _
            (sMatch.StartsWith("*") AndAlso sValue.EndsWith(sMatch.Substring(1), StringComparison.OrdinalIgnoreCase)) OrElse _
            (sMatch.EndsWith("*") AndAlso sValue.StartsWith(sMatch.Substring(0, sMatch.Length - 1), StringComparison.OrdinalIgnoreCase))) Then Return False

        Return True
    End Function

    Friend Sub ListACsWithRegNo(ByVal sRegNo As String, ByRef listACTitles As List(Of String), ByRef listAC_Candidates As List(Of Object))
        ' Collects every aircraft whose flight plans use this registration, compared
        ' case-insensitively, once per title. listACTitles and listAC_Candidates grow in
        ' parallel, and plans are scanned from last to first.
        Dim i As Integer
        Dim acli As listAC.ACListItem
        Dim acfi As ACFileItem
        For i = listFP_Main.Count - 1 To 0 Step -1
            If listFP_Main(i).ACReg.Equals(sRegNo, StringComparison.OrdinalIgnoreCase) Then
                acli = listAC.GetACListItem_RefNo(listAC_Main, listFP_Main(i).ACRefNo)
                ' Aircraft with a RefNo of 0 or less are skipped.
                If acli.RefNo > 0 AndAlso MakeUniqueList_Str(listACTitles, acli.Title) Then
                    acfi = New ACFileItem : acfi.Title = acli.Title : acfi.Folder = acli.Path : acfi.Cruise = acli.Cruise
                    listAC_Candidates.Add(acfi)
                End If
            End If
        Next
    End Sub
End Module
