Imports System.IO
Module AircraftCfg

  ''' <summary>
  ''' Byte offset of the radius inside the .mdl file; GetModelRadius and SaveModelRadius both use
  ''' it, so they read and write the same bytes.
  ''' </summary>
  Private Const RADIUS_OFFSET As Integer = 28

  Public Function GetCfgFilePath(ByVal sVer As String) As String
    'Find the SimObject path from the "<v>.cfg" (in "ApplicationData"), where <v> is "FS9" or "FSX".
    '  (Sets flag if non-existant).
    Dim sPath As String = ""
    Dim nStart As Integer

    ' The "missing" flag is set first and cleared at the FileExists check only when a candidate
    ' file exists, so it stays set if every candidate fails.
    If sVer = "FS9" Then Common.bNoFS9cfg = True Else Common.bNoFSXcfg = True
    ' Candidates are tried in order: the per-user roaming app data path, common app data, local
    ' app data, the previously stored path, and finally a file the user picks. The first one that
    ' exists is returned.
    For I As Integer = 0 To 4
      Select Case I
        Case 0 : sPath = Application.UserAppDataPath.ToUpper
        Case 1 : sPath = Application.CommonAppDataPath
        Case 2 : sPath = Application.LocalUserAppDataPath.ToUpper
        Case 3 : sPath = If(sVer = "FS9", sPath_FS9_Cfg, sPath_FSX_Cfg)
        Case 4
          MsgBox("Unable to locate " & sVer & ".cfg file (which identifies the AI aircraft top folders).  Please select it from the next dialog.")
          sPath = GetFileToOpen("", False, "", "cfg", "Select " & sVer & ".cfg File")
          ' Storing the user's choice lets later calls find it at candidate 3 without asking
          ' again.
          If sVer = "FS9" Then sPath_FS9_Cfg = sPath Else sPath_FSX_Cfg = sPath
      End Select
      ' For the three app data paths, the path is cut just after "\Roaming\" (9 characters),
      ' "\AppData\" (9) or "\APPLICATION DATA\" (18), keeping the trailing backslash. For example,
      ' "C:\USERS\X\APPDATA\ROAMING\CO\APP\1.0" becomes "C:\USERS\X\APPDATA\ROAMING\" and then
      ' "...ROAMING\Microsoft\FSX\FSX.cfg".
      If I < 3 Then
        nStart = sPath.LastIndexOf("\Roaming\", StringComparison.OrdinalIgnoreCase)
        If nStart >= 0 Then
          sPath = (sPath & " ").Substring(0, nStart + 9).Trim
        Else
          nStart = sPath.LastIndexOf("\AppData\", StringComparison.OrdinalIgnoreCase)
          If nStart >= 0 Then
            sPath = (sPath & " ").Substring(0, nStart + 9).Trim
          Else
            nStart = sPath.LastIndexOf("\APPLICATION DATA\", StringComparison.OrdinalIgnoreCase)
            If nStart >= 0 Then sPath = (sPath & " ").Substring(0, nStart + 18).Trim
          End If
        End If
        ' A marker found at position 0 counts as not found here; the empty path then fails
        ' FileExists.
        If nStart > 0 Then
          sPath = sPath & "Microsoft\" & sVer & "\" & sVer & ".cfg"
        Else
          sPath = ""
        End If
      End If

      If FileExists(sPath) Then
        If sVer = "FS9" Then bNoFS9cfg = False Else bNoFSXcfg = False
        Return sPath
      End If
    Next I
    Return ""
  End Function

  ''' <summary>
  ''' Returns 1 when sDir has at least one visible subfolder and its own config file has category
  ''' airplane, helicopter or none. It returns 0 otherwise, and -1 when access is denied.
  ''' </summary>
  Friend Function IsAircraftFolder(ByRef sDir As String) As Integer
    ' Determines if the given "Aircraft" folder is a "top-level" folder containing sub-folders.
    Dim sCFG As String = ""
    Dim list As New List(Of String)
    Dim bClosedProgBar As Boolean = False
    Dim bFound As Boolean = False


    ' Must be a folder that is not hidden or system.
    Try
      ' Masking with Hidden, System and Directory and comparing to Directory lets through only
      ' directories that are neither hidden nor system.
      If (My.Computer.FileSystem.GetFileInfo(sDir).Attributes And (FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Directory)) = FileAttributes.Directory Then
        For Each sSub As String In My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly)
          If (My.Computer.FileSystem.GetDirectoryInfo(sSub).Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 Then
            sCFG = GetCfgFileName(sDir)
            If sCFG <> "" Then
              GetAircraftCfgByPath(sDir, list)
              ' CInt(True) is -1 in VB, so Abs maps True to 1 and False to 0.
              Return Math.Abs(CInt(IsAircraft(list)))
            End If
          End If
        Next
        'We found no Aircraft subfolders - this is NOT a top folder.
        Return 0
      Else
        Return 0     'This is not a top folder.
      End If

    Catch ex As UnauthorizedAccessException
      Return -1
    End Try
  End Function

  ''' <summary>
  ''' FS9 (0) always yields its single Aircraft folder and returns 1. FSX (1) returns 1 when any
  ''' SimObjectPaths entry was found, 0 when none was, or the ReadTextFile_List result when that is
  ''' not positive. Any other version returns 0.
  ''' </summary>
  Friend Function GetAircraftTopFolders(ByVal fFSVer As Integer, ByRef listACTopFolders As List(Of String)) As Integer
    Dim listCfg As New List(Of String)
    Dim sLine As String

    GetAircraftTopFolders = 0
    listACTopFolders.Clear()

    If fFSVer = 0 Then
      listACTopFolders.Add(sPath_FS9 & "\Aircraft")
      Return 1

    ElseIf fFSVer = 1 Then
      GetAircraftTopFolders = ReadTextFile_List(GetCfgFilePath("FSX"), listCfg)
      If GetAircraftTopFolders > 0 Then
        For I As Integer = 0 To listCfg.Count - 1
          ' Only the first [MAIN] section is read; its entries end at the next line that starts
          ' with "[".
          If listCfg(I).StartsWith("[MAIN]", StringComparison.OrdinalIgnoreCase) Then
            For J As Integer = I + 1 To listCfg.Count - 1
              sLine = listCfg(J)
              If sLine.StartsWith("[") Then Exit For
              If sLine.ToUpper.StartsWith("SIMOBJECTPATHS.", StringComparison.OrdinalIgnoreCase) Then
                ' Worked example: "SimObjectPaths.0=SimObjects\Airplanes // note" gives
                ' "SimObjects\Airplanes // note" after the "=", then "SimObjects\Airplanes" once
                ' the comment is stripped. Having no ":", it is treated as relative and prefixed
                ' with the FSX root.
                sLine = sLine.Substring((sLine & "= ").IndexOf("=") + 1)                ' Extract the aircraft folder portion.
                ' Appending vbCrLf guarantees IndexOf finds a match, so text without a line break
                ' is kept whole.
                sLine = sLine.Substring(0, (sLine & vbCrLf).IndexOf(vbCrLf))             ' Remove Excess Lines (we just have the aircraft location now)
                sLine = sLine.Substring(0, (sLine & "//").IndexOf("//")).Trim           ' Remove a trailing comment
                If sLine <> "" Then
                  If sLine.IndexOf(":") < 0 Then sLine = sPath_FSX & "\" & sLine        ' Add path if required.
                  listACTopFolders.Add(sLine)
                End If
              End If
            Next
            Exit For
          End If
        Next
        Return CInt(IIf(listACTopFolders.Count > 0, 1, 0))
      End If
    End If
  End Function

  ''' <summary>
  ''' Appends to listFolders without clearing it. Each entry is either a full path or just the
  ''' folder name, and names are sorted. Returns the result of the last GetAircraftFolders call; a
  ''' top folder that fails stops the scan.
  ''' </summary>
  Friend Function GetAllAircraftFolders(ByRef listFolders As List(Of String), ByVal bAllFolders As Boolean, ByVal bFolderName As Boolean, ByVal fFSVer As Integer) As Boolean   ' Scans folders and all subfolders for "aircraft.cfg" files
    Dim listTopFolder As New List(Of String)
    Dim listAC As New List(Of String)
    Dim bGotAny As Boolean = False
    Dim bClosedBar As Boolean = False

    ' If a "Fast Reload" has been requested from Menu "Restart/Reset AIFP2" and we have reloaded an AI traffic file (Therefore "sLastSimObjectsFolder" will be valid) then
    '  Just use the appropriate "SimObjects" folder, in the "top folders" enumerator.

    bClosedBar = Not IsProgressBarOpen_1()
    If bClosedBar Then NewProgressBar_1(1, "", "CollectFolders")
    Dim I As Integer = GetAircraftTopFolders(fFSVer, listTopFolder)
    If I >= 0 Then
      If I > 0 And listTopFolder.Count > 0 Then
        For Each sTopFolder As String In listTopFolder
          ' A top folder is skipped only when bAllFolders is false, the version is FSX, and a last
          ' SimObjects folder under this version's path is known that differs from this top
          ' folder. This restricts a fast reload to that one folder.
          If bAllFolders Or (fFSVer <> 1) Or (Common.sLastSimObjectsFolder = "") Or (Not Common.sLastSimObjectsFolder.StartsWith(Common.GetFSVerPath(fFSVer = 0, fFSVer = 1))) Or (sTopFolder = Common.sLastSimObjectsFolder) Then
            listAC.Clear()
            ' With bScan False, only the immediate subfolders are listed; no aircraft check is
            ' made.
            bGotAny = GetAircraftFolders(sTopFolder, listAC, False)   ' All files in Root (4th Param = "False")
            If Not bGotAny Then Exit For
            If bClosedBar Then UpdateProgressBar_1(listAC.Count, -1, "Scanning Aircraft in """ & sTopFolder & """.")
            For Each sACPath In listAC
              If bFolderName Then
                listFolders.Add(GetLastPathElement(sACPath))     ' Just the name
              Else
                listFolders.Add(sACPath)     ' Full Path
              End If
            Next
          End If
        Next
        If bFolderName Then listFolders.Sort()
      Else
        MsgBox("Unable to access aircraft folders.")
      End If
    End If
    If bClosedBar Then CloseProgressBar_1()
    Return bGotAny
  End Function

  ''' <summary>
  ''' Returns False when the top folder is missing or an exception occurs. With bScan True,
  ''' ExpandDir recurses and keeps only folders it classifies as aircraft.
  ''' </summary>
  Friend Function GetAircraftFolders(ByRef sTopFolder As String, ByRef listFolders As List(Of String), ByVal bScan As Boolean) As Boolean   ' Scans folders and all subfolders for "aircraft.cfg" files
    Dim bReturn As Boolean = False
    Dim sActAirFolder As String

    Try
      If FolderExists(sTopFolder) Then
        If bScan Then
          bReturn = ExpandDir(sTopFolder, listFolders)
        Else
          For Each sActAirFolder In My.Computer.FileSystem.GetDirectories(sTopFolder, FileIO.SearchOption.SearchTopLevelOnly)
            If FolderExists(sActAirFolder) Then listFolders.Add(sActAirFolder)
          Next
          bReturn = True
        End If
      End If
    Catch ex As Exception
      MsgBox("Unable to access aircraft folders." & vbCrLf & ex.Message)
    End Try
    Return bReturn
  End Function

  ''' <summary>
  ''' Depth-first walk: a result of 0 descends into subfolders, 1 adds the folder, and -1 (access
  ''' denied) skips it while still returning True. The first exception stops the remaining siblings
  ''' and passes False up through every level.
  ''' </summary>
  Private Function ExpandDir(ByVal sDir As String, ByRef list As List(Of String)) As Boolean
    Dim bResult As Boolean = True

    Try
      If sDir <> "" Then
        If IsAircraftFolder(sDir) >= 0 Then
          If IsAircraftFolder(sDir) = 0 Then
            For Each sActAirFolder In My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly)
              bResult = ExpandDir(sActAirFolder, list)
              If Not bResult Then Exit For
            Next
          Else
            list.Add(sDir)   '      This is an aircraft folder.
          End If
        End If
      End If

    Catch ex As Exception
      MsgBox("Unable to access aircraft folders." & vbCrLf & ex.Message)
      bResult = False
    End Try
    Return bResult
  End Function

  ''' <summary>
  ''' Aircraft.cfg wins when both files exist. The returned lower-case name is appended to the
  ''' folder path, and "" means neither file is present.
  ''' </summary>
  Public Function GetCfgFileName(ByVal sPath As String) As String
    If FileExists(sPath & "\Aircraft.cfg") Then
      Return "aircraft.cfg"
    ElseIf FileExists(sPath & "\Sim.cfg") Then
      Return "sim.cfg"
    Else
      Return ""
    End If
  End Function

  Friend Function GetAircraftCfgByPath(ByVal sPath_ACFolder As String, ByRef listAircraftCfg As List(Of String)) As Boolean
    ' Collect the Aircraft/Sim.cfg for any aircraft in the preferences menu (AI At Airport Dialog).
    ' If folder contains BOTH "aircraft.cfg" and "sim.cfg", "aircraft.cfg" will be used.
    Dim z As Integer = listAircraftCfg.Count - 1

    ' The list is cleared first so one folder's lines never mix with a previous folder's.
    listAircraftCfg.Clear()
    z = listAircraftCfg.Count - 1
    Return ReadTextFile_List(sPath_ACFolder & "\" & GetCfgFileName(sPath_ACFolder), listAircraftCfg) > 0
  End Function

  ''' <summary>
  ''' Loads each aircraft folder's config in turn and stops at the first with a [fltsim.*] section
  ''' whose title matches, ignoring case. It returns that folder and leaves listAircraftCfg holding
  ''' its lines; with no match the list is cleared and "" is returned.
  ''' </summary>
  Friend Function GetAircraftCfgByTitle(ByRef listAircraftCfg As List(Of String), ByVal sTitle As String, ByVal fFSVer As Integer) As String
    Dim bClosedBar As Boolean
    Dim listFolders As New List(Of String)

    bClosedBar = Not IsProgressBarOpen_1()
    If bClosedBar Then NewProgressBar_1(1, "", "GetCfgByTitle")
    If sTitle.Trim <> "" Then
      If GetAllAircraftFolders(listFolders, True, False, fFSVer) Then
        For Each sACFolder As String In listFolders
          If GetAircraftCfgByPath(sACFolder, listAircraftCfg) Then
            If FindAIData(listAircraftCfg, sTitle) <> -1 Then
              If bClosedBar Then CloseProgressBar_1()
              Return sACFolder
            End If
          End If
        Next
      End If
    End If
    listAircraftCfg.Clear()
    If bClosedBar Then CloseProgressBar_1()
    Return ""
  End Function

  ''' <summary>
  ''' Returns the index of the matching section header line, which GetCfgItem and SaveCfgItem take
  ''' as the section start, or -1 when no match is found.
  ''' </summary>
  Friend Function FindAIData(ByRef listAircraftCfg As List(Of String), ByVal sTitle As String) As Integer
    Dim I As Integer

    For I = 0 To listAircraftCfg.Count - 1
      If listAircraftCfg(I).StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) AndAlso sTitle.Equals(GetCfgItem(listAircraftCfg, I, "title"), StringComparison.OrdinalIgnoreCase) Then
        Exit For
      End If
    Next I
    If I >= listAircraftCfg.Count Then Return -1
    Return I
  End Function

  Friend Function GetAircraftCfgItem(ByRef listAircraftCfg As List(Of String), ByVal sSection As String, ByVal sItem As String) As String
    Return GetCfgItem(listAircraftCfg, FindCfgSection(listAircraftCfg, 0, sSection), sItem)
  End Function

  Friend Function GetAIDataItem(ByRef listAircraftCfg As List(Of String), ByVal sTitle As String, ByVal sItem As String) As String
    Return GetCfgItem(listAircraftCfg, FindAIData(listAircraftCfg, sTitle), sItem)
  End Function

  ''' <summary>
  ''' Gathers every non-empty title of [fltsim.*] sections in file order, keeping duplicates;
  ''' returns True when at least one is found.
  ''' </summary>
  Friend Function GetAITitles(ByRef listAircraftCfg As List(Of String), ByRef listAircraft As List(Of String)) As Boolean
    Dim sTitle As String

    listAircraft.Clear()
    For I As Integer = 0 To listAircraftCfg.Count - 1
      If listAircraftCfg(I).StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) Then
        sTitle = GetCfgItem(listAircraftCfg, I, "title")
        If sTitle <> "" Then listAircraft.Add(sTitle)
      End If
    Next
    Return listAircraft.Count > 0
  End Function

  Friend Function IsAircraft(ByRef listAircraftCfg As List(Of String)) As Boolean
    ' Check [GENERAL] to make sure it is Category=Airplane/Helicopter (or no category).
    Dim sCategory As String = GetAircraftCfgItem(listAircraftCfg, "[general]", "category").ToLower()
    ' A missing category counts as an aircraft, so configs without [general] category pass.
    Return sCategory = "" Or sCategory = "airplane" Or sCategory = "helicopter"
  End Function

  Friend Function GetCruiseSpeed(ByRef listAircraftCfg As List(Of String)) As Integer
    Return MakeInt(GetAircraftCfgItem(listAircraftCfg, "[reference speeds]", "cruise_speed"), "An aircraft.cfg cruise speed")
  End Function

  Friend Function GetRegNo(ByVal sTitle As String, ByVal fFSVer As Integer) As String
    Dim listAircraft As New List(Of String)

    ' Returns the atc_id of the first config with that title, or "" when no config matches.
    If GetAircraftCfgByTitle(listAircraft, sTitle, fFSVer) <> "" Then Return GetAIDataItem(listAircraft, sTitle, "atc_id")
    Return ""
  End Function

  ''' <summary>
  ''' Example: model=abc leads to &lt;folder&gt;\model.abc\Model.cfg, and a line "normal=plane"
  ''' there gives &lt;folder&gt;\model.abc\plane.mdl. Without a model value the folder is plain
  ''' "model". Only the first "normal" line is used; on any failure a message is shown and ""
  ''' returned.
  ''' </summary>
  Friend Function GetModelFilePath(ByVal sPath_ACFolder As String, ByRef listAircraftCfg As List(Of String), ByVal sTitle As String) As String   ' Return '.mdl' associated with "Title=<sTitle>"
    Dim listModel As New List(Of String)
    Dim sSuffix As String = GetAIDataItem(listAircraftCfg, sTitle, "model")
    Dim sModel As String

    If sSuffix <> "" Then sSuffix = "." & sSuffix
    sModel = sPath_ACFolder & "\model" & sSuffix
    If ReadTextFile_List(sModel & "\Model.cfg", listModel) > 0 Then
      For I As Integer = 0 To listModel.Count - 1
        sSuffix = listModel(I)
        ' Requiring "=" after the six characters and optional spaces rejects keys that merely
        ' start with "normal".
        If sSuffix.StartsWith("normal", StringComparison.OrdinalIgnoreCase) AndAlso sSuffix.Substring(6).TrimStart.StartsWith("=") Then
          sModel = sModel & "\" & (sSuffix & " ").Substring(sSuffix.IndexOf("=") + 1).Trim
          If Not sModel.EndsWith(".mdl", StringComparison.OrdinalIgnoreCase) Then sModel = sModel & ".mdl"
          If FileExists(sModel) Then Return sModel
          Exit For
        End If
      Next

    End If
    MsgBox("Unable to find/access "".mdl"" file to obtain aircraft radius for """ & sTitle & """.")
    Return ""
  End Function

  Friend Function GetModelRadius(ByVal sPath_ACFolder As String, ByRef listAircraftCfg As List(Of String), ByVal sTitle As String) As Integer   ' Return Radius from ".mdl file"
    ' The array holds five bytes; ToUInt32 uses the first four, in the machine's byte order.
    Dim nByte(4) As Byte

    ReadDataFile(GetModelFilePath(sPath_ACFolder, listAircraftCfg, sTitle), nByte, RADIUS_OFFSET, 1)
    Return CInt(BitConverter.ToUInt32(nByte, 0))
  End Function

  Friend Function GetImageFilePath(ByVal sPath_ACFolder As String, ByRef listAircraftCfg As List(Of String), ByVal sTitle As String) As String
    Dim sImgFile As String = ""
    Dim listModel As New List(Of String)
    Dim sTexture As String = GetAIDataItem(listAircraftCfg, sTitle, "texture")

    If sTexture <> "" Then sTexture = "." & sTexture
    ' Example: texture=xyz gives <folder>\texture.xyz\Thumbnail.jpg; "" is returned when that file
    ' is absent.
    sImgFile = sPath_ACFolder & "\texture" & sTexture & "\Thumbnail.jpg"
    If Not FileExists(sImgFile) Then sImgFile = ""
    Return sImgFile
  End Function
#Region "TEST - WRITING AIRCRAFT.CFG"
  ''' <summary>
  ''' As used here, FindCfgItem's result means: 0 cannot save, a negative value -n inserts a new
  ''' line at n, and a positive value is the existing item's line. The existing line is replaced,
  ''' keeping any "//" comment, e.g. "cruise_speed=250 // kts" saved as 300 becomes
  ''' "cruise_speed=300         // kts".
  ''' </summary>
  Friend Function SaveCfgItem(ByRef listAircraftCfg As List(Of String), ByVal nSectionIndex As Integer, ByVal sItem As String, ByVal sData As String) As Boolean
    Dim nIndex As Integer = FindCfgItem(listAircraftCfg, nSectionIndex, sItem)
    Dim nCmt As Integer

    If nIndex <> 0 Then
      sItem = sItem & "=" & sData
      If nIndex < 0 Then
        listAircraftCfg.Insert(-nIndex, sItem)
      Else
        sData = listAircraftCfg(nIndex)
        nCmt = sData.IndexOf("//")
        If nCmt >= 0 Then sItem = sItem & "         " & sData.Substring(nCmt)
        listAircraftCfg(nIndex) = sItem
      End If
      Return True
    End If
    Return False
  End Function

  Friend Function SaveAircraftCfgItem(ByRef listAircraftCfg As List(Of String), ByVal sSection As String, ByVal sItem As String, ByVal sData As String) As Boolean
    Return SaveCfgItem(listAircraftCfg, FindCfgSection(listAircraftCfg, 0, sSection), sItem, sData)
  End Function

  Friend Function SaveAIDataItem(ByRef listAircraftCfg As List(Of String), ByVal sTitle As String, ByVal sItem As String, ByVal sData As String, ByVal bWasThereBefore As Boolean) As Boolean
    'Either save non-blank value or an item that was there before.
    Dim nSection As Integer
    Dim bReturn As Boolean = False

    ' An empty list returns False without any change or message.
    If listAircraftCfg.Count > 0 Then     ' Check first, in case of bad title.
      ' A blank or "0" value for an item not present before is skipped, and True is still
      ' returned.
      If bWasThereBefore Or (sData <> "" And sData <> "0") Then   ' If we didn't have the field before it's OK to end without adding it.
        nSection = FindAIData(listAircraftCfg, sTitle)

        If nSection >= 0 Then
          bReturn = SaveCfgItem(listAircraftCfg, nSection, sItem, sData)
        Else
          MsgBox("Title not found in current ""aircraft.cfg""/""sim.cfg"".")
        End If
      Else
        bReturn = True
      End If
    End If
    Return bReturn
  End Function

  Friend Function SaveAircraftCfg(ByVal sPath_ACFolder As String, ByRef listAircraftCfg As List(Of String)) As Boolean
    ' GetCfgFileName picks the file again, so the write targets the same file GetAircraftCfgByPath
    ' read, as long as the folder is unchanged.
    Return (WriteTextFile_List(sPath_ACFolder & "\" & GetCfgFileName(sPath_ACFolder), listAircraftCfg))
  End Function

  Friend Function SaveModelRadius(ByVal sPath_ACFolder As String, ByRef listAircraftCfg As List(Of String), ByVal sTitle As String, nRadius As Integer) As Boolean
    ' BitConverter.GetBytes on an Integer gives four bytes, written at the same offset
    ' GetModelRadius reads.
    Return WriteDataFile(GetModelFilePath(sPath_ACFolder, listAircraftCfg, sTitle), BitConverter.GetBytes(nRadius), RADIUS_OFFSET, 1)
  End Function
#End Region

End Module
