Option Explicit On

Friend Class CompileDialog

    Friend Shared bLastCompile_Suffix As Boolean = False
    ''' <summary>
    ''' Set from fTargetFSVer when the type is first used. Compile_Load resets it on every open.
    ''' </summary>
    Private Shared fLastCheckedFSVer As Integer = fTargetFSVer

    Friend Shared bUseStructuredFN As Boolean = False   'True if the user checks "Use structured file name"
    Friend Shared sStructuredFNKey As String = ""       'Key value typed in the structured file name tb

    ''' <summary>
    ''' Shared so the World\Scenery choice carries over to the next opening of the dialog.
    ''' </summary>
    Friend Shared bSWS As Boolean = False

    '*************************************************************
    '
    '   Class for the Compile Dialog.  The traffic file can be compiled for
    '   FS9 or FSX. 
    '
    '*************************************************************

    Private Const BTNLABEL_EXIT As String = "Continue"
    ''' <summary>
    ''' Shared so that Compile and btnCompile_Click can set the value that Open returns.
    ''' </summary>
    Private Shared fReturn As Integer

    ''' <summary>
    ''' MakeTrafficFileName tests this to decide whether to read the suffix checkbox.
    ''' </summary>
    Private Shared frmCompileDialog As CompileDialog = Nothing      'Form for this dialog

    Private Shared sCompileDir As String = ""               'Working folder where traffic files are compiled
    Friend Shared bResequence As Boolean = True

    ''' <summary>
    ''' An empty string skips the old-file search in Compile.
    ''' </summary>
    Private Shared sCheckForOldFiles As String                      'String containing the Airline name for removing old traffic file(s)

    ''' <summary>
    ''' Source path the displayed name is derived from. EnableControls compares it with
    ''' sLastFileLoaded.
    ''' </summary>
    Private sFileName_Base As String
    Private sTrafficName_Base As String


    Public Shared Function Open(ByVal sTrafficPath As String, _
                                ByVal bUseLastCompileFSVer As Boolean, _
                                ByVal bAPMsg As Boolean, _
                                ByVal bCompileBtn As Boolean, _
                                ByVal sCheckForOldFiles_ As String) As Integer
        '********************************************************************************
        '   Open the Compile Dialog form and immediately compile or allow the user to 
        '   configure the destination file and compile manually.
        '
        ' Inputs:   sTrafficPath            Path to the file to be compiled.  (optional)
        '                                   If sTrafficPath = "" then the Compile form
        '                                   is opened to allow manual compile.  If it
        '                                   is a full path, compile immediately according
        '                                   to current parameters. (flag for 'recompile)
        '           bUseLastCompileFSVer    Compile for the last compiled FS version (True)
        '                                   or for the target FS version (False).  Only if
        '                                   sTrafficPath is given.
        '           bAPMsg                  Airport message flag, passed on to Compile()
        '           bCompileBtn             True if the button is to read "Compile", false
        '                                   after the compile is complete and 
        '                                   the button reads "Continue"
        '           sCheckForOldFiles_      A string containing a search parameter for
        '                                   removing old traffic file(s)
        ' Returns:  The FS version compiled for, or -1
        '********************************************************************************

        'Set the output parameter to an invalid value
        fReturn = -1

        sCheckForOldFiles = sCheckForOldFiles_

        ' Limit check runs before either path, so an oversized list returns -1 without opening the
        ' form.
        If listFP_Main.Count > 65533 Then
            MsgBox("The Flight Plan List contains more than 65,533 flight plans - the FS9 and FSX internal limit. " & _
                        "Some flight plans must be removed in order to compile.")
            Return fReturn
        End If

        If sTrafficPath <> "" Then

            'Compile w/o running the compile dialog form
            fLastCompile_FSVer = fTargetFSVer
            ' fLastCompile_FSVer was just set to fTargetFSVer, so both values of
            ' bUseLastCompileFSVer compile for the target version. The result reaches the caller
            ' through the shared fReturn, which Compile sets.
            Compile(sTrafficPath, bUseLastCompileFSVer, bAPMsg)

        Else
            'Run the Compile dialog form

            frmCompileDialog = New CompileDialog
            ' With the "Continue" label, btnCompile_Click returns the chosen version without
            ' compiling.
            If Not bCompileBtn Then
                frmCompileDialog.btnCompile.Text = BTNLABEL_EXIT
            End If
            ' fReturn stays -1 unless btnCompile_Click sets it before the form closes.
            frmCompileDialog.ShowDialog()

            'Clean up after close of form
            frmCompileDialog.Dispose()
            ' Clearing the reference makes MakeTrafficFileName fall back to bLastCompile_Suffix
            ' once the form is gone.
            frmCompileDialog = Nothing
        End If

        Return fReturn

    End Function

    Private Sub Compile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '*****************************************************************************
        ' On opening, set up the radio buttons to the target FS version.
        ' Initialize the output directory that was last used
        ' and the last used file name.
        '*****************************************************************************

        Dim fFSVer As Integer = fTargetFSVer

        'Enable/disable the sprefix option based on the install version
        chkSuffix.Enabled = fFSVer <> -1

        ' Setting the box may fire chkS_W_S_CheckedChanged before the radio buttons are set.
        ' sCompileDir is reassigned from the last folders just below.
        chkSWS.Checked = bSWS

        Call SetFSVerRBs(rbFS9, rbFSX, fFSVer, False)      'Set the FS version radio button

        fLastCheckedFSVer = fFSVer

        'Mirror last compile Sprefix & sResequence settings
        chkSuffix.Checked = bLastCompile_Suffix
        chkResequence.Checked = bResequence
        chkUseStructuredFN.Checked = bUseStructuredFN

        ' An empty key defaults to "000" so structured names always carry a key field.
        If sStructuredFNKey = "" Then
            sStructuredFNKey = "000"
        End If
        tbStructuredFNKey.Text = sStructuredFNKey

        If rbFS9.Checked Then
            sCompileDir = sLastCompile_Dir_FS9

        ElseIf rbFSX.Checked Then
            sCompileDir = sLastCompile_Dir_FSX
        End If

        ' With no remembered folder, saving to Scenery\World\Scenery is forced.
        If sCompileDir = "" Then
            bSWS = True
            chkSWS.Checked = True
        End If

        ' A remembered World\Scenery folder ticks the box instead of filling tbFolder.
        If sCompileDir.EndsWith("\Scenery\World\scenery", StringComparison.OrdinalIgnoreCase) Then
            chkSWS.Checked = True
        Else
            'Initialize the destination directory to the previously saved directory
            tbFolder.Text = sCompileDir
        End If
        'Initialize the target file name to match that of the loaded file
        sFileName_Base = sLastFileLoaded
        ' Only the file name is shown. The call also updates sLastCompile_Dir as a side effect.
        tbFileName.Text = GetLastPathElement(MakeTrafficFileName(sFileName_Base, fFSVer, chkSuffix.Checked, True))

        EnableControls()

    End Sub

    Public Shared Function MakeTrafficFileName(ByVal sPath_LoadedFile As String, _
                                               ByVal fFSVer As Integer, _
                                               ByVal bSuffix As Boolean, _
                                               ByVal bAddTrafficPrefix As Boolean) As String
        '********************************************************************
        '   Build the compile destination name and location based on the name
        '   of the currently open file, the compile version and the s-prefix
        '   flag.
        '
        ' Inputs:   sPath_LoadedFile        Path to the file either loaded or last
        '                                       saved by the user.
        '           fFSVer                  FS9 or FSX
        '           bSuffix                 Add or remove _FS9 or _FSX from the file's name
        '           bAddTrafficPrefix       If true, the file name will have "traffic" as
        '                                   part of the file name
        '********************************************************************

        Dim iTokenPos As Integer
        Dim sNewPath As String = ""

        ' An empty path yields "" with no folder and no extension.
        If sPath_LoadedFile = "" Then
            Return sNewPath
        End If

        ' Once structured naming is on and a cfg is loaded, only the non-emptiness of
        ' sPath_LoadedFile matters. btnCompile_Click passes the file-name box text, but the name
        ' is still rebuilt here from listCfg.
        If bUseStructuredFN And listCfg.Count > 0 Then

            'Build the structured file name from the key, the provider, the airline
            'and the season (cfg file)

            Dim sSource As String
            Dim sSeason As String

            sNewPath = "_" & sStructuredFNKey & "_"

            sSource = GetCfgItem(listCfg, 0, "Provider")
            If sSource = "" Then
                sSource = "DEF"
            End If
            ' Example: key "000", empty Provider, Airline "Air One", Season "WINTER". This gives
            ' "_000_DEF_Air_One_WIER", and later "<dir>\Traffic_000_DEF_Air_One_WIER.bgl".
            sNewPath = sNewPath & sSource & "_" & GetCfgItem(listCfg, 0, "Airline").Replace(" ", "_") & "_"

            sSeason = GetCfgItem(listCfg, 0, "Season")
            ' A Season of 2 characters or fewer adds nothing, leaving the name ending in "_".
            If sSeason.Length > 2 Then
                sNewPath = sNewPath & sSeason.Substring(0, 2) & sSeason.Substring(sSeason.Length - 2)
            End If

            ' Structured names always carry the "Traffic" prefix, whatever the caller passed.
            bAddTrafficPrefix = True

        Else

            If bAddTrafficPrefix Then
                'This section deals with the issue of the full path file name containing enough information
                'to derive the "traffic" prefix which must be added to the destination file name.
                If sPath_LoadedFile.EndsWith(".zip", StringComparison.OrdinalIgnoreCase) Then
                    sNewPath = GetLastPathElement(sPath_LoadedFile)
                    ' The ".zip" is 4 characters. Example: "ABC.zip" becomes "_ABC", then
                    ' "TrafficABC" is avoided and "Traffic_ABC" is produced at the end.
                    sNewPath = "_" & sNewPath.Substring(0, sNewPath.Length - 4)
                Else
                    Dim sLayerDesignation As String
                    If sPath_LoadedFile.ToLower.EndsWith(".bgl", StringComparison.OrdinalIgnoreCase) Then
                        sLayerDesignation = "Traffic"
                    Else
                        sLayerDesignation = "Flightplans"
                    End If
                    sNewPath = UniquePartOfFilename(sPath_LoadedFile, sLayerDesignation, False)

                    ' Falls back to the whole last path element when no unique part is found.
                    If sNewPath = "" Then
                        sNewPath = GetLastPathElement(sPath_LoadedFile)
                    End If
                End If
            Else
                'Strip off the full file name (minus suffix) from the compile target field 
                sNewPath = GetLastPathElement(sPath_LoadedFile)
                iTokenPos = sNewPath.LastIndexOf(".")
                ' A name without a dot is kept whole. The extension is replaced by ".bgl" when the
                ' path is assembled.
                If iTokenPos >= 0 Then
                    sNewPath = sNewPath.Substring(0, iTokenPos)
                End If
            End If

        End If

        'Strip off old sprefixes
        Dim sSFile_OldSI As String
        ' The length check stops a name that is only "_FS9" from being emptied. Example: "ABC_FSX"
        ' becomes "ABC".
        If sNewPath.Length > 4 Then
            sSFile_OldSI = sNewPath.Substring(sNewPath.Length - 4)
            If sSFile_OldSI.Equals("_FS9", StringComparison.OrdinalIgnoreCase) Or _
                    sSFile_OldSI.Equals("_FSX", StringComparison.OrdinalIgnoreCase) Then
                sNewPath = sNewPath.Substring(0, sNewPath.Length - 4)
            Else
                sSFile_OldSI = ""
            End If
        Else
            sSFile_OldSI = ""
        End If

        'Add the s-prefix to saved file name for that FSversion, if selected
        If (fFSVer <> -1) And bSuffix And _
        (((frmCompileDialog Is Nothing) And bLastCompile_Suffix) Or _
        (Not frmCompileDialog Is Nothing) AndAlso (frmCompileDialog.chkSuffix.Checked)) Then
            sSFile_OldSI = "_" & MakeFSVerString(fFSVer)
        End If

        'Derive the compile folder location (if not already defined) based on fFSVer and last compile locations
        If fFSVer = 0 Then
            sLastCompile_Dir = sLastCompile_Dir_FS9
        Else
            sLastCompile_Dir = sLastCompile_Dir_FSX
        End If

        ' A folder chosen in the dialog wins. This function also overwrites the shared
        ' sLastCompile_Dir, not only the returned path.
        If (sLastCompile_Dir <> sCompileDir) And (sCompileDir <> "") Then
            sLastCompile_Dir = sCompileDir
        Else

            ' With no remembered folder, or with the World\Scenery box ticked, the sim's
            ' Scenery\World\Scenery is used. A remembered folder already under the matching sim
            ' root is kept.
            If ((sLastCompile_Dir = "") Or bSWS) Then
                If fFSVer = 1 And sLastCompile_Dir.StartsWith(sPath_FSX, StringComparison.OrdinalIgnoreCase) Then
                    'No need to do anything 
                ElseIf fFSVer = 0 And sLastCompile_Dir.StartsWith(sPath_FS9, StringComparison.OrdinalIgnoreCase) Then
                    'No need to do anything 
                Else
                    sLastCompile_Dir = GetFSVerPath(fFSVer = 0, fFSVer = 1) & _
                            "\Scenery\World\Scenery"
                End If
            End If
        End If

        ' When bSuffix is False, any suffix stripped above is dropped, not restored.
        sNewPath = sLastCompile_Dir & "\" & _
                    (IIf(bAddTrafficPrefix, "Traffic", "")).ToString & sNewPath & _
                    (IIf(bSuffix, sSFile_OldSI, "")).ToString & _
                ".bgl"

        Return sNewPath

    End Function

    '*****************************************************************************************************
    '
    '   Form Control procedures
    '
    '*****************************************************************************************************

    Private Sub EnableControls()
        '*****************************************************************************
        '   (Re)set the enable/disable condition of various form buttons
        '*****************************************************************************

        Dim bNewFile As Boolean

        'Enable/disable the folder controls depending on the S-W-S check
        tbFolder.Enabled = Not chkSWS.Checked
        btnSelect.Enabled = Not chkSWS.Checked

        ' Compile needs a file name, a folder or the World\Scenery box, and a chosen version.
        btnCompile.Enabled = ((tbFileName.Text <> "") And (chkSWS.Checked Or (tbFolder.Text <> ""))) And _
                                (rbFS9.Checked Or rbFSX.Checked)

        'LastFileLoaded is the same as is indicated when the compile parameters were last initialized
        bNewFile = (sFileName_Base = sLastFileLoaded)

        'If the last file loaded is different from the name in the FileName tb, then disable the
        'structured file name
        chkUseStructuredFN.Enabled = bNewFile
        ' The key box is editable only while structured naming is on and the name still comes from
        ' the loaded file. Typing a name in tbFileName_LostFocus changes sFileName_Base, which
        ' disables both controls.
        tbStructuredFNKey.Enabled = bNewFile And chkUseStructuredFN.Enabled And chkUseStructuredFN.Checked
    End Sub

    ''' <summary>
    ''' Separates user typing from programmatic updates to tbFileName. Only user typing may replace
    ''' the base name.
    ''' </summary>
    Dim bFileNameChanged As Boolean = False

    Private Sub tbFileName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFileName.GotFocus
        bFileNameChanged = False
    End Sub

    Private Sub Controls_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFileName.TextChanged, tbFolder.TextChanged
        '*****************************************************************************
        '   Fires when tbFolder or tbFileName is edited.
        '*****************************************************************************

        'Tell the system whether the text changed or just navigated to
        If sender Is tbFileName Then
            ' Programmatic updates happen while the box is unfocused, so Focused is True only for
            ' typed changes.
            bFileNameChanged = tbFileName.Focused
        End If

        EnableControls()

    End Sub

    Private Sub chkS_W_S_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSWS.CheckedChanged
        '****************************************************************************
        '   Fires when the S-W-S checkbox is changed
        '****************************************************************************

        If chkSWS.Checked Then
            sCompileDir = GetFSVerPath(rbFS9.Checked, rbFSX.Checked) & "\Scenery\World\Scenery"
        Else
            sCompileDir = tbFolder.Text
        End If

        bSWS = chkSWS.Checked

        EnableControls()

    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        '****************************************************************************
        '   Opens the destination folder browser and sets the new traffic file destination
        '****************************************************************************

        Dim sNewFolder As String

        sNewFolder = tbFolder.Text

        If sNewFolder = "" Then
            sNewFolder = GetFSVerPath(rbFS9.Checked, rbFSX.Checked) & "\Addon scenery"
        End If

        sNewFolder = BrowseFolders(sNewFolder, "Enter path to folder where traffic file is to be saved")

        If sNewFolder <> "" Then
            tbFolder.Text = sNewFolder
            sCompileDir = sNewFolder
        End If

        EnableControls()

    End Sub

    Private Sub tbFolder_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFolder.LostFocus
        '*****************************************************************************
        '   Fires when tbFolder loses focus.  Check whether the folder exists.
        '*****************************************************************************

        Dim sFolder As String = tbFolder.Text

        ' OrElse and AndAlso make the prompt appear only when the folder is missing, and the
        ' creation happen only on Yes. Focus returns to the box on No or on a failed create.
        If sFolder <> "" Then
            'Check whether the folder exists, and offer to create it if it doesn't
            If Not (FolderExists(sFolder, False) OrElse (MsgBox("The specified folder does not exist.  " & _
            "Do you want to create it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes AndAlso _
            CreateFolder(sFolder))) Then
                'User refused to create new folder: reset the focus to the folder.
                tbFolder.Focus()
            Else
                sCompileDir = tbFolder.Text
            End If
        End If

        EnableControls()

    End Sub


    Private Sub tbFileName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFileName.LostFocus
        '*****************************************************************************
        '   Fires when tbFilename loses focus.  Check whether the file name is valid.
        '*****************************************************************************
        Dim sFile As String = tbFileName.Text

        If sFile <> "" Then
            ' An empty result means the name was not accepted, so focus returns to the box.
            Dim Result As String = File_Handling.CheckSaveFileName_Standard(tbFileName.Text, "Traffic")
            If Result <> "" Then
                ' Only a typed name replaces the base. A typed name also switches structured
                ' naming off.
                If bFileNameChanged Then
                    tbFileName.Text = Result
                    sFileName_Base = Result
                    chkUseStructuredFN.Checked = False
                End If
            Else
                'The user should correct the filename
                tbFileName.Focus()
            End If
        End If

        EnableControls()

    End Sub


    '*************************************************************************
    '   The following 3 routines change the compile file name according to
    '   the current parameters
    '*************************************************************************

    Private Sub rbVersion_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFS9.CheckedChanged, rbFSX.CheckedChanged
        '*****************************************************************************
        '   Calculate and populate the revised load/save location based on the selected
        '   FS version radio button.  Fires when the radio buttons are changed.
        '*****************************************************************************

        Dim sTargetFoldervalueChecks As String = ""
        Dim sTargetFoldervalueActions As String = ""
        Dim sNewDestPath_Old As String = ""
        Dim sNewDestPath_New As String = ""
        Dim sFSPath_Old As String = ""
        Dim sDestFolder_Old As String = ""
        Dim sDestFolder_New As String = ""
        Dim sTextInTFolder As String

        sNewDestPath_Old = tbFolder.Text

        ' The folder is moved to FSX only when FS9 is not installed or the current folder lies
        ' under the FS9 root. The FS9 branch below mirrors this.
        If rbFSX.Checked And (sPath_FSX <> "") And ((sPath_FS9 = "") Or _
                    (sNewDestPath_Old.StartsWith(sPath_FS9, StringComparison.OrdinalIgnoreCase))) Then
            sDestFolder_New = sLastCompile_Dir_FSX
            sDestFolder_Old = sLastCompile_Dir_FS9
            sNewDestPath_New = sPath_FSX
            sFSPath_Old = sPath_FS9
            sTargetFoldervalueChecks = "X"
            sTargetFoldervalueActions = "9"
        ElseIf rbFS9.Checked And (sPath_FS9 <> "") And _
                ((sPath_FSX = "") Or (sNewDestPath_Old.StartsWith(sPath_FSX, StringComparison.OrdinalIgnoreCase))) Then
            sDestFolder_New = sLastCompile_Dir_FS9
            sDestFolder_Old = sLastCompile_Dir_FSX
            sNewDestPath_New = sPath_FS9
            sFSPath_Old = sPath_FSX
            sTargetFoldervalueChecks = "9"
            sTargetFoldervalueActions = "X"

        End If

        If sTargetFoldervalueChecks <> "" Then
            ' The remembered folder prefix is swapped first, then the sim root prefix. Example:
            ' "D:\FS9\Addon Scenery\AI" with FSX at "E:\FSX" becomes "E:\FSX\Addon Scenery\AI".
            If (sDestFolder_Old <> "") And sNewDestPath_Old.StartsWith(sDestFolder_Old, StringComparison.OrdinalIgnoreCase) And _
                    (sDestFolder_New <> "") Then
                sNewDestPath_Old = sDestFolder_New & sNewDestPath_Old.Substring(sDestFolder_Old.Length())
            ElseIf (sFSPath_Old <> "") And sNewDestPath_Old.StartsWith(sFSPath_Old, StringComparison.OrdinalIgnoreCase) Then
                sNewDestPath_Old = sNewDestPath_New & sNewDestPath_Old.Substring(sFSPath_Old.Length())
            End If

            sTextInTFolder = GetFileFolder(sNewDestPath_Old)

            ' When the parent folder does not exist, the path is rebuilt under the new sim's Addon
            ' Scenery\scenery.
            If Not FolderExists(sTextInTFolder, False) Then
                'Weird setting in the destination field, force it to be correct
                sNewDestPath_Old = sNewDestPath_New & "\Addon Scenery\scenery\" & GetLastPathElement(sNewDestPath_Old)
            End If

            'Change the version in the file name according to the version radio button
            If sNewDestPath_Old.EndsWith("_FS" & sTargetFoldervalueActions & ".bgl", StringComparison.OrdinalIgnoreCase) Then
                ' Cutting 5 characters removes the version letter and ".bgl". Example:
                ' "..._FS9.bgl" becomes "..._FSX.bgl".
                sNewDestPath_Old = sNewDestPath_Old.Substring(0, sNewDestPath_Old.Length - 5) & _
                         sTargetFoldervalueChecks & ".bgl"
            End If

            'Set the new file and folder names in the UI
            tbFolder.Text = sNewDestPath_Old
            sCompileDir = GetFileFolder(sNewDestPath_Old)

        End If

        'Save the currently checked radio button for the FS version
        fLastCheckedFSVer = MakeFSVerFlag(rbFS9, rbFSX)

        'Set the File Name in the UI
        tbFileName.Text = GetLastPathElement(MakeTrafficFileName(sFileName_Base, fLastCheckedFSVer, chkSuffix.Checked, True))

        EnableControls()

    End Sub

    Private Sub chkSuffix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSuffix.CheckedChanged
        '*******************************************************************************
        '   Change the compile file name when the "add/remove suffix" is changed
        '*******************************************************************************

        tbFileName.Text = GetLastPathElement(MakeTrafficFileName(sFileName_Base, fLastCheckedFSVer, chkSuffix.Checked, True))

    End Sub

    '*************************************************************************
    '   The following routine changes the compile file name depending on
    '   whether the structured file name has been set up.
    '*************************************************************************

    Private Sub chkStructuredFN_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseStructuredFN.CheckedChanged, tbStructuredFNKey.TextChanged
        '*******************************************************************************
        '   Change the compile file name when the "use structured file name" is changed
        '*******************************************************************************

        If sender Is chkUseStructuredFN Then
            ' The shared fields are updated before the name is rebuilt, because
            ' MakeTrafficFileName reads them.
            bUseStructuredFN = chkUseStructuredFN.Checked
        ElseIf sender Is tbStructuredFNKey Then
            sStructuredFNKey = tbStructuredFNKey.Text
        End If

        tbFileName.Text = GetLastPathElement(MakeTrafficFileName(sFileName_Base, fLastCheckedFSVer, chkSuffix.Checked, True))

    End Sub

    Private Sub btnCompile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        '*****************************************************************************
        '   Compile the traffic file to the sLastCompilePath location based on the current
        '   values of the radio buttons and the file name.
        '*****************************************************************************

        bLastCompile_Suffix = chkSuffix.Checked

        fLastCompile_FSVer = MakeFSVerFlag(rbFS9, rbFSX)

        ' The name is rebuilt from the box text without the Traffic prefix. The folder comes from
        ' sCompileDir, and the extension becomes ".bgl".
        sLastCompilePath = MakeTrafficFileName(tbFileName.Text, fLastCompile_FSVer, chkSuffix.Checked, False)

        bResequence = chkResequence.Checked

        If btnCompile.Text <> BTNLABEL_EXIT Then
            ' True makes Compile use the fLastCompile_FSVer set just above.
            fReturn = Compile(sLastCompilePath, True, True)
        Else
            fReturn = fLastCompile_FSVer

        End If

        ' Called for both Compile and Continue.
        Main_Panel.NewCompilePath(sLastCompilePath)

        Me.Close()

    End Sub
    Public Shared Function Compile(ByVal sTrafficPath As String, _
                                    ByVal bUseLastCompileVer As Boolean, _
                                    ByVal bAPMsg As Boolean) As Integer
        '*****************************************************************************************
        '   Compile the bgl file using the CompileTrafficFile() function
        '
        ' Inputs:   sTrafficPath        --- Destination path for the traffic file
        '           bUseLastCompileVer  --- Use fLastCompile_FSVer as the version
        '                                   number.  If false, use fTargetFSVer
        '           bAPMsg              --- Airport message flag (not used)
        '*****************************************************************************************

        Dim lstFP As New List(Of ListFP.FPListItem)         'Validated flight plans
        Dim lstAP As New List(Of listAP.APListItem)         'Airports of the validated traffic
        Dim lstAC As New List(Of listAC.ACListItem)         'Validated aircraft

        Dim AC As listAC.ACListItem
        Dim i As Integer
        Dim iInsertPos As Integer
        Dim j As Integer
        Dim k As Integer

        Dim sApprovedAPs As New List(Of String)
        Dim iApprovedRefnoList As New List(Of Integer)
        Dim sApprovedACPaths As New List(Of String)
        Dim sOldFiles As New List(Of String)
        Dim iInsertRangeCount As Integer

        'Prompt shown when offering to delete old traffic files of the airline in sCheckForOldFiles
        Dim sMultiTokens As String = "The listed files appear to be old AI traffic files for " & vbCrLf & _
                                        sCheckForOldFiles & ". " & _
                                        "Please select any that will be replaced " & vbCrLf & _
                                        " by the new traffic file and they will be deleted."
        Dim iSelIndexes As List(Of Integer)
        Dim iPos1 As Integer
        Dim sFilePath As String
        Dim j1 As Integer

        'Set the invalid input, then reset it if found to be OK
        fReturn = -1

        'Set the working folder used to compile and where it is actually saved
        sLastCompile_Dir = GetFileFolder(sTrafficPath)

' Reached again after the folder is created, to retry the compile.
Begin:
        If FolderExists(sLastCompile_Dir, False) Then

            sLastCompilePath = sTrafficPath

            'Get the FSversion from the input parameter or last compile
            Dim fFSVer As Integer
            If bUseLastCompileVer Then
                fFSVer = fLastCompile_FSVer
            Else
                fFSVer = fTargetFSVer
            End If

            ' Any version other than 0 is remembered as the FSX folder.
            If fFSVer = 0 Then
                sLastCompile_Dir_FS9 = sLastCompile_Dir
            Else
                sLastCompile_Dir_FSX = sLastCompile_Dir
            End If

            If sCheckForOldFiles <> "" Then
                'Find any old traffic files in this folder
                Call CheckForOldFiles(sOldFiles, sLastCompile_Dir, _
                                        sCheckForOldFiles, sTrafficPath, fFSVer)
            End If

            If sOldFiles.Count > 0 Then
                ' The sort must happen before the list is shown, because the returned indexes
                ' point into this sorted list.
                sOldFiles.Sort()

                iSelIndexes = SelectFromList.Open("Select File(s) to Delete", sOldFiles, _
                            Nothing, "Delete", "", sMultiTokens, _
                            SelectionMode.MultiExtended, New Point(-1, -1), False, "", Nothing, Nothing)

                For j1 = 0 To iSelIndexes.Count - 1

                    sFilePath = sOldFiles(iSelIndexes(j1))
                    iPos1 = sFilePath.IndexOf("(")

                    ' Entries have the form "name (folder)", as built by CheckForOldFiles, and the
                    ' first "(" is taken as the separator. Example: "TrafficA.bgl (C:\X)" has "("
                    ' at 13. The folder is the 4 characters from index 14, which drops the ")".
                    ' The name is the first 12 characters, which drops the space before "(".
                    sFilePath = sFilePath.Substring(iPos1 + 1, _
                                                sFilePath.Length - iPos1 - 2) & _
                                                "\" & sFilePath.Substring(0, iPos1 - 1)

                    DeleteFile(sFilePath)
                Next

            End If

            If File_Handling.ValidateListsForSave(listFP_Main, listAC_Main, listAP_Main, iApprovedRefnoList, sApprovedAPs, fFSVer) Then
                If Not bAbort Then
                    For Each ap As listAP.APListItem In listAP_Main

                        ' BinarySearch assumes sApprovedAPs is already sorted with the same ASCII
                        ' comparer. A negative result is still accepted when the entry at index Not i
                        ' equals the ICAO ignoring case. The (Not i) < Count test keeps that index
                        ' inside the list.
                        i = sApprovedAPs.BinarySearch(ap.ICAO, New Utilities.AsciiCompare)
                        'BinarySearch gets into all sorts of weird trouble for non present icaos.
                        If i < 0 AndAlso (Not i) < sApprovedAPs.Count() AndAlso _
                            sApprovedAPs(Not i).Equals(ap.ICAO, StringComparison.OrdinalIgnoreCase) Then
                            i = Not i
                        End If
                        If i >= 0 Then
                            lstAP.Add(ap)
                        End If
                    Next
                    'checks for aborts:
                    Application.DoEvents()
                End If

                If Not bAbort Then
                    For i = 0 To listAC_Main.Count - 1
                        AC = listAC_Main.Item(i)
                        ' BinarySearch only gives a meaningful answer if iApprovedRefnoList is
                        ' sorted ascending.
                        If iApprovedRefnoList.BinarySearch(AC.RefNo) >= 0 Then
                            lstAC.Add(AC)
                            'Add this info to the aircraft info if resequence is chosen 
                            If bResequence AndAlso AircraftCfg.GetAircraftCfgByPath(AC.Path, sApprovedACPaths) Then
                                ' Val returns 0 for a missing or non-numeric wing_span, which
                                ' gives 0 / 6.56 + 0.5 = 0.5. Example: wing_span 117.5 gives 17.91
                                ' + 0.5 = 18.41 before MakeInt.
                                If fFSVer = 1 Then

                                    'Prepare the data point for the resequence (for FSX: Radius_Parking)
                                    'computed from the aircraft.cfg wing span.
                                    AC.Radius_Parking = MakeInt(Val(AircraftCfg.GetAircraftCfgItem(sApprovedACPaths, _
                                                "[airplane_geometry]", "wing_span")) / 6.56 + 0.5, _
                                                "An aircraft.cfg wing_span")

                                Else
                                    AC.Radius_Parking = AircraftCfg.GetModelRadius(AC.Path, _
                                                               sApprovedACPaths, AC.Title)
                                End If
                            End If

                            If bAbort Then
                                Exit For
                            End If
                        End If

                        Application.DoEvents()
                    Next
                End If

                'Append flight plans to validated file list
                For Each fp As ListFP.FPListItem In listFP_Main
                    ' Entries with a negative ACRefNo are not flight plans and are left out of the
                    ' compile.
                    If fp.ACRefNo >= 0 Then     'Check that this is an FP line and not inter-AC logic
                        lstFP.Add(fp)
                    End If
                Next

                'checks for aborts:
                Application.DoEvents()

                If bResequence Then
                    'Group the flight plans by aircraft, with the aircraft ordered by
                    'descending parking radius (largest first).

                    ProgressBar.NewProgressBar_1(lstFP.Count, _
                                                 "Resequencing aircraft and flight plans", _
                                                 "CompileDialog")

                    'Sort the aircraft in descending order of parking radius
                    lstAC.Sort(New Compare_Radius_Parking)

                    'Sort the flight plans by aircraft reference number
                    lstFP.Sort(New Compare_ACRefNo)

                    'Move each aircraft's flight plans to the front in the order of the sorted aircraft list
                    ProgressBar.IncProgressBar_1(1)

                    Dim iACRefNo As Integer = 0
                    iInsertPos = 0

                    ' Each aircraft's plans are moved to the front in lstAC order, largest parking
                    ' radius first. Plans whose ACRefNo matches no aircraft in lstAC stay behind
                    ' the moved ones, in ascending ACRefNo order.
                    For k = 0 To lstAC.Count - 1
                        iACRefNo = lstAC(k).RefNo

                        For i = iInsertPos To lstFP.Count - 1
                            If lstFP(i).ACRefNo = iACRefNo Then
                                Exit For
                            End If
                        Next

                        ' When the search loop runs off the end, i equals lstFP.Count, meaning
                        ' this aircraft has no flight plans left to move.
                        If i < lstFP.Count Then
                            ' lstFP is sorted by ACRefNo, so this aircraft's plans are contiguous
                            ' from i. j stops on the last plan of the run. If the run reaches the
                            ' end of the list, the loop finishes with j = Count - 1. If i is
                            ' already the last index, the loop body never runs and j stays i,
                            ' giving a run of 1.
                            For j = i To lstFP.Count - 2
                                If lstFP(j + 1).ACRefNo <> iACRefNo Then
                                    Exit For
                                End If
                            Next

                            iInsertRangeCount = j - i + 1

                            ' Copies the run to the front, then removes the original, which the
                            ' insert has shifted up by the run length. Example: iInsertPos 0 and a
                            ' run of 3 at index 5: the copies go to 0..2, the originals move to
                            ' 8..10, and 8..10 are removed. This needs i >= iInsertPos, which the
                            ' search from iInsertPos guarantees.
                            lstFP.InsertRange(iInsertPos, lstFP.GetRange(i, iInsertRangeCount))
                            iInsertPos += iInsertRangeCount

                            lstFP.RemoveRange(i + iInsertRangeCount, iInsertRangeCount)
                        End If

                        ProgressBar.IncProgressBar_1(iInsertRangeCount)
                    Next

                    ProgressBar.CloseProgressBar_1()

                End If

                'checks for aborts:
                Application.DoEvents()

                'Compile the traffic file
                If bAbort Then Return fReturn
                ' A failed compile returns -1 without updating the UI.
                If Not Compiler.CompileTrafficFile(sTrafficPath, _
                                          lstFP, _
                                          lstAP, _
                                          lstAC, _
                                          fFSVer) Then Return fReturn

                MessageBox_NonModal.MsgBox_NonModal("Compile successful.", 0, 2000, False)

                'Update the UI
                FPEditor.FPListChanged(-1, True, -2)
                FPEditor.ACListChanged(-1, True, -1)

                'If writing a .bgl file, change the file save name to the file that was physically
                'written.
                If sLastFileLoaded.ToLower.EndsWith(".bgl", StringComparison.OrdinalIgnoreCase) Then
                    FPEditor.SetTitleBar(sTrafficPath, False)
                End If

                ' Returns fLastCompile_FSVer even when fFSVer came from fTargetFSVer.
                fReturn = fLastCompile_FSVer

            Else

                ' Closes any progress bar left open by the failed validation.
                ProgressBar.CloseProgressBar_1()
                'Validation failed, exit without compiling
            End If
        ElseIf MsgBox("The destination folder for the specified traffic file does not exist.  Do you want to create it?", _
                        MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' A failed create falls through and returns -1.
            If CreateFolder(GetFileFolder(sTrafficPath)) Then
                GoTo Begin
            End If

        End If

        Return fReturn

    End Function

    Private Shared Sub CheckForOldFiles(ByRef listFiles As List(Of String), ByVal sFolder As String, _
                                        ByVal sAirline As String, ByVal sNewFileName As String, ByVal fFSver As Integer)
        '*****************************************************************************
        '   Search for old traffic files that may no longer validate flights or aircraft due to
        '   aircraft.cfg updates, which would cause the FS sim to crash without warning at
        '   start time.
        '
        ' Input:    listFiles       Output list
        '           sFolder         Folder to be searched for traffic files
        '           sAirline        Airline source name string
        '           sNewFileName    Name of the new traffic file
        '           fFSVer          FS version 
        '*****************************************************************************

        Dim iCutLength As Integer = sFolder.Length

        'First search the compile folder
        If FolderExists(sFolder, False) Then
            For Each sFile As String In My.Computer.FileSystem.GetFiles( _
               sFolder, _
                Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
                ' GetFiles returns full paths, so sNewFileName must also be a full path for the
                ' file being written to be excluded.
                If Not sFile.Equals(sNewFileName, StringComparison.OrdinalIgnoreCase) AndAlso IsOldFiles(sFile, sAirline) Then
                    ' Adding 1 to iCutLength removes the folder and its trailing backslash,
                    ' leaving only the file name.
                    listFiles.Add(sFile.Substring(iCutLength + 1) & _
                        " (" & sFolder & ")")
                End If
            Next
        End If

        'Next search the compile location for whichever version we are compiling to, if it is different from the first 
        'directory searched
        Dim sFolder2 As String = GetFSVerPath(fFSver = 0, fFSver = 1) & _
                                            "\Scenery\World\Scenery"
        iCutLength = sFolder2.Length

        ' The second folder is skipped when the compile folder equals it or lies under it, so the
        ' same files are not listed twice.
        If FolderExists(sFolder2, False) AndAlso Not sFolder.StartsWith(sFolder2, StringComparison.OrdinalIgnoreCase) Then
            For Each sFile As String In My.Computer.FileSystem.GetFiles( _
               sFolder2, _
                Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
                If Not sFile.Equals(sNewFileName, StringComparison.OrdinalIgnoreCase) AndAlso IsOldFiles(sFile, sAirline) Then
                    listFiles.Add(sFile.Substring(iCutLength + 1) & _
                        " (" & sFolder2 & ")")
                End If
            Next
        End If

    End Sub
    Private Shared Function IsOldFiles(ByVal sPath_File As String, ByVal sAirline As String) As Boolean
        '********************************************************************************************
        '   Check whether the file name starts with "traffic" (in any case) and contains the
        '   airline name
        '
        ' Inputs:   sPath_File      Path to the file to check
        '           sAirline        Airline name to search for
        ' Returns:  True            The file name is a traffic file's and contains the airline name
        '           False           It does not
        '********************************************************************************************

        Dim sFileName As String
        sFileName = GetLastPathElement(sPath_File)
        If Not sFileName.StartsWith("traffic", StringComparison.OrdinalIgnoreCase) Then Return False

        ' String.IndexOf is case-sensitive here. Three spellings are tried: "Air One", "AirOne"
        ' and "Air_One". This is only reached with a non-empty airline, because of the check in
        ' Compile.
        If (sFileName.IndexOf(sAirline) < 0) AndAlso _
                (sFileName.IndexOf(sAirline.Replace(" ", "")) < 0) AndAlso _
                (sFileName.IndexOf(sAirline.Replace(" ", "_")) < 0) Then

            Return False
        End If

        Return True

    End Function

    ' ******************************************************************************
    '   Comparators
    ' ******************************************************************************

    Private Class Compare_Radius_Parking
        Implements System.Collections.Generic.IComparer(Of listAC.ACListItem)
        '*****************************************************************************************
        '   Comparator for Radius_Parking - Because this sort is used in the resequence,
        '   sort in reverse order, biggest first.
        '*****************************************************************************************

        Public Function Compare(ByVal x As listAC.ACListItem, ByVal y As listAC.ACListItem) As Integer _
            Implements System.Collections.Generic.IComparer(Of listAC.ACListItem).Compare
            ' The sign is negated so that the largest radius sorts first. List.Sort is not stable,
            ' so aircraft with equal radii come out in no fixed order.
            Return -(x.Radius_Parking.CompareTo(y.Radius_Parking))
        End Function
    End Class

    Private Class Compare_ACRefNo
        Implements System.Collections.Generic.IComparer(Of ListFP.FPListItem)
        '*****************************************************************************
        '   Comparator for ACRefNo
        '*****************************************************************************

        Public Function Compare(ByVal x As ListFP.FPListItem, ByVal y As ListFP.FPListItem) As Integer _
            Implements System.Collections.Generic.IComparer(Of ListFP.FPListItem).Compare
            ' Ascending order keeps each aircraft's plans contiguous, which the run search in
            ' Compile depends on.
            Return x.ACRefNo.CompareTo(y.ACRefNo)
        End Function
    End Class

End Class
