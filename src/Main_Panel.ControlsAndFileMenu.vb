Imports System.IO

Partial Class Main_Panel
    Inherits System.Windows.Forms.Form

    Public Sub EnableControls()
        Dim b As Boolean

        ' nMissingACs is recounted by RefreshACList, so this is only current after a list refresh.
        btnRepaints.Enabled = ((nMissingACs > 0) And bTargetFSVerInstalled)
        b = ((listAC_Main.Count > 0) And (listFP_Main.Count > 0))
        btnSpecialLivery.Enabled = b
        btnSingleLivery.Enabled = b
        btnInstallArchive.Enabled = b
        'The [...] button is enabled if a file has been loaded
        b = ((sPath_Source <> "") Or tbPath_Source.Text.Equals(TITLE_MERGED_FILES))
        tbPath_Save.Enabled = b
        btnSelect_Path_Save.Enabled = b
        ' b still carries the loaded-file test. The library name also needs a save path, entry
        ' creation allowed, and the target simulator installed.
        b = ((b) And (tbPath_Save.Text <> "") And (bSLEntryEnabled) And (bTargetFSVerInstalled))
        lblSceneryLibrary.Enabled = bSLEntryEnabled
        tbName_SLEntry.Enabled = b
        lblName_SLEntry.Enabled = b
        ' The checkbox additionally needs a non-empty name.
        chkMakeSLEntry.Enabled = ((b) And (tbName_SLEntry.Text <> ""))

        ' Save depends only on the path text, not on whether a file is loaded.
        btnSave.Enabled = (tbPath_Save.Text <> "")
    End Sub

    Private Sub btnRepaints_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRepaints.Click
        Dim nACRefNo As Integer
        Dim n As Integer

        n = lbAC.SelectedIndex
        If n >= 0 Then
            ' The flag must match the format RefreshACList used for the item text, or the number
            ' cannot be parsed back.
            nACRefNo = listAC.ExtractACRefNo_FromString(lbAC.Items.Item(n).ToString, rbRefNo.Checked)
        Else
            ' 0 is passed when no aircraft is selected.
            nACRefNo = 0
        End If
        Call MissingACs.Open(nACRefNo, True)
        RefreshACList()
    End Sub

    ''' <summary>
    ''' Runs both for the browse button and when the path box loses focus.
    ''' </summary>
    Private Sub btnSelect_Path_Source_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect_Path_Source.Click, tbPath_Source.LostFocus
        Dim s As String

        If sender Is btnSelect_Path_Source Then
            tbPath_Source.Text = GetFileToOpen(sLastFileLoaded_Dir, True, "", "**", "Select Source File")
        Else
            ' On lost focus, no reload happens when the text still names the loaded file, ignoring
            ' case, or shows the merged-files title, which is not a path.
            If tbPath_Source.Text.Equals(sPath_Source, StringComparison.OrdinalIgnoreCase) Then Exit Sub
            If tbPath_Source.Text.Equals(TITLE_MERGED_FILES) Then Exit Sub
        End If
        ' The stored path changes before loading, even if the load then fails.
        sPath_Source = tbPath_Source.Text

        s = sPath_Source

        If (s <> "") Then
            If LoadMainFile(s) Then
                EnableControls()
            End If
        End If

        Form_Activated(Nothing, Nothing)
    End Sub

    Private Sub chkFS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFS9.CheckedChanged, rbFSX.CheckedChanged
        Call FPEditor.ParrotButtons()
        SelectFSVersion(rbFS9.Checked, rbFSX.Checked)
        ' The file name is regenerated only when a cfg is loaded; listCfg can be Nothing before
        ' the first load.
        If (listCfg IsNot Nothing) AndAlso (listCfg.Count > 0) Then
            tbPath_Save.Text = CompileDialog.MakeTrafficFileName(sLastFileLoaded, fTargetFSVer, CompileDialog.bLastCompile_Suffix, True)
        End If
        EnableControls()
    End Sub

    Private Sub rbRefNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTitle.CheckedChanged, rbRefNo.CheckedChanged
        ' CheckedChanged fires for both the button being cleared and the one being set, so only
        ' the checked one re-sorts.
        If DirectCast(sender, System.Windows.Forms.RadioButton).Checked Then
            Call FPEditor.ParrotButtons()
            listAC.SortACList(listAC_Main, rbRefNo.Checked)
            Call FPEditor.ParrotButtons()
        End If
    End Sub

    ''' <summary>
    ''' Click is not raised when Checked is set in code, so only user clicks update the flag.
    ''' </summary>
    Private Sub chkRenumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRenumber.Click
        bAlwaysRenumberACs = chkRenumber.Checked
    End Sub


    Private Sub chkUseACCruisespeed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseACCfgCruiseSpeed.Click
        bUseACCfgCruiseSpeed = chkUseACCfgCruiseSpeed.Checked
    End Sub

    Private Sub btnSelect_Path_SpecialLivery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSpecialLivery.Click
        Dim sCfgPath As String

        sCfgPath = GetFileToOpen(sLastFileLoaded_Dir, True, "", "cfg", "Select Special Livery File")
        If sCfgPath <> "" Then
            SpecialLivery.open(sCfgPath)
            EnableControls()
        End If
    End Sub

    Private Sub btnSelect_Path_SingleLivery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSingleLivery.Click
        Dim i As Integer
        Dim listAC_Candidates As New List(Of Object)
        Dim indices As New List(Of Integer)
        Dim listACs As New List(Of String)
        Dim listACDescs As New List(Of String)
        Dim listACFolders As New List(Of String)
        Dim mbResult As MsgBoxResult
        Dim sSearch_ACCfgCallsign As String

        ' The loop keeps prompting after each pass and only ends on blank input or when no match
        ' is found.
        Do
            listACs.Clear() : listAC_Candidates.Clear() ' each pass starts from empty lists
            'Prompt for the user to enter the registration numbers of the aircraft for which we are replacing a repaint
            sRegNo_SingleLivery = Split(InputBox("Enter registration number(s) used in the flight plans of the aircraft you wish to replace.  (If more than one, use "","" as a separator.)", , ""), ",")
            ' Only the first entry is tested, so input such as ",N123" also ends the sub.
            If sRegNo_SingleLivery(0).Trim = "" Then Exit Sub

            'S: Step through the list of entries, gathering the list of aircraft that match any of the reg#s supplied by the user
            For i = 0 To sRegNo_SingleLivery.Count - 1
                ListACsWithRegNo(sRegNo_SingleLivery(i).Trim, listACs, listAC_Candidates)
                If listACs.Count > 0 Then Exit For
            Next
            'E: Step through the list of entries...

            If listACs.Count > 0 Then
                mbResult = MsgBox("Is the repaint you wish to use already installed?", MsgBoxStyle.YesNoCancel)
                If mbResult <> MsgBoxResult.Cancel Then
                    'Ask the user if a repaint has been installed, then check the currently-loaded .cfg file the "callsign=" value for that entry
                    If listCfg.Count > 0 Then
                        ' The first cfg entry's callsign is used as the search seed for the
                        ' selection window; it is left empty when no cfg is loaded.
                        sSearch_ACCfgCallsign = "Callsign=" & GetCfgItem(listCfg, 0, "CALLSIGN")
                    Else
                        sSearch_ACCfgCallsign = ""
                    End If

                    ' bSLInstalled is kept at form level because DoSingleLivery reads it to decide
                    ' whether to suffix the new title.
                    bSLInstalled = (mbResult = MsgBoxResult.Yes)
                    If bSLInstalled Then
                        'Pass the user to a window to specify which aircraft to replace, 
                        ListOfSelectedACs("Select Aircraft with New Livery", "Apply New Livery", New Point(-1, -1), False, listAC_Candidates, sSearch_ACCfgCallsign, AddressOf DoSingleLivery)
                    Else
                        'If it is not installed and there is only one reg# specified, we can travel straight to the dialog
                        'that will let the user specify the repaint to use (which will lead to a subsequent dialogue div).
                        'Otherwise we must display an error.
                        If sRegNo_SingleLivery.Count = 1 Then
                            ' The list is rebuilt from the one registration number before the base
                            ' aircraft is offered.
                            listACs.Clear()
                            ListACsWithRegNo(sRegNo_SingleLivery(0).Trim, listACs, listAC_Candidates)
                            If listACs.Count >= 1 Then
                                indices = SelectFromList.Open("Select Base Aircraft for New Livery", listACs, Nothing, "Apply New Livery", "More Options", "", SelectionMode.One, New Point(-1, -1), False)
                                ' Exactly one pick is applied at once; any other result falls back
                                ' to the wider selection window.
                                If indices.Count = 1 Then
                                    DoSingleLivery(listAC_Candidates, indices)
                                Else
                                    'The user did not select an aircraft, so give them a window so they can.
                                    ListOfSelectedACs("Select Base Aircraft for New Livery", "Apply New Livery", New Point(-1, -1), False, listAC_Candidates, sSearch_ACCfgCallsign, AddressOf DoSingleLivery)
                                End If
                            End If
                        Else
                            MsgBox("You may specify only a single registration number if the aircraft is not installed")
                        End If
                    End If
                End If
            Else
                MsgBox("The registration number(s) you entered are not used in the currently-loaded flight plans.")
                Exit Sub
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Also passed as the callback to ListOfSelectedACs. It returns False unless exactly one
    ''' aircraft index is given.
    ''' </summary>
    Private Function DoSingleLivery(ByRef listAC_Candidates As List(Of Object), ByRef indices As List(Of Integer)) As Boolean
        Dim acitem As ACFileItem
        Dim i As Integer
        Dim bOK As Boolean

        If indices.Count = 1 Then
            'Loop through the registration numbers the user entered, converting each into a reference to the selected aircraft
            Dim fp As ListFP.FPListItem
            Dim bFound As Boolean
            Dim k As Integer
            Dim sTitle As String

            acitem = listAC_Candidates.Item(indices.Item(0))

            'Copy the selected aircraft into a new addition
            sTitle = acitem.Title
            ' When the repaint is not yet installed, the registration is appended to the title.
            ' For example, "B737" with "N123AB" becomes "B737-N123AB".
            If bSLInstalled = False Then sTitle &= "-" & sRegNo_SingleLivery(i).Trim
            bOK = (listAC.MakeACListItem(listAC_Main, nHighestACRefNo + 1, acitem.Cruise, sTitle, acitem.Folder, -1, "", False, True) >= 0)

            'Find all flight plan entries that have one of the aircraft specified by the user, and 
            'then reset its ACRefNo value to the aircraft just created
            If bOK Then
                bFound = False
                For i = 0 To sRegNo_SingleLivery.Count - 1
                    For k = 0 To listFP_Main.Count - 1
                        fp = listFP_Main.Item(k)
                        If fp.ACReg.Equals(sRegNo_SingleLivery(i).Trim, StringComparison.OrdinalIgnoreCase) Then
                            ' New flight plans point at nHighestACRefNo, while the aircraft was
                            ' created as nHighestACRefNo + 1, so this depends on MakeACListItem
                            ' having raised nHighestACRefNo to the number it just created.
                            fp.ACRefNo = nHighestACRefNo
                            ' The updated item is written back into the list at the same position.
                            listFP_Main.Item(k) = fp
                            bFound = True
                        End If
                    Next
                Next i
                If bFound = False Then MsgBox("One or more registration numbers not found in the flight plans.")
            End If

        Else
            bOK = False
        End If

        ' The editor is refreshed even when nothing was changed or the add failed.
        FPEditor.FPListChanged(0, True, -2)
        Return bOK
    End Function

    Private Sub InstallArchive(ByVal sender As Object, ByVal e As EventArgs) Handles btnInstallArchive.Click
        Dim i As Integer           'Loop counter
        Dim sFile As String
        Dim listSource As New List(Of String)
        Dim listDests As New List(Of String)
        Dim sArchivePath As String
        Dim nRepaintFile As Integer   'Result of extracting the archive
        Dim listACJunk As New List(Of String)
        Dim listACTitles As New List(Of String)
        Dim list_Archive_CfgFile As New List(Of String)
        Dim list_Archive_ACFiles As New List(Of String)
        Dim list_AC_Models As New List(Of String)
        Dim list_AC_Textures As New List(Of String)
        Dim ACFromACCfg As New MissingAC
        Dim bArchive_HasTitle_Duplicates As Boolean
        Dim bArchive_MissingTextures As Boolean
        Dim bArchive_MissingModels As Boolean
        Dim bArchive_MissingAirFile As Boolean
        Dim bHasErrors As Boolean
        Dim nNextFltSimNo As Integer
        Dim bInstall As Boolean
        Dim nSpecificModel As Integer
        Dim bOK As Boolean

        Dim sNewACs As String = ""
        ' This is a fixed folder that is reused for every archive and deleted at the end of the
        ' sub.
        Dim sArchive_ExtractionFolder As String = sFolder_Repaints & "\" & "Archive to Install"

        'Unzip the archive, and check to see if there is a file with the [fltsim] information in the archive.
        'If it does NOT exist, prompt the user to point us to the file
        sArchivePath = GetFileToOpen(sFolder_Repaints, False, "", "zip", "Select archive file")
        If (sArchivePath <> "") AndAlso IsZip(sArchivePath, True, False) Then
            nRepaintFile = UnzipFile(sArchivePath, sArchive_ExtractionFolder, True)
            If nRepaintFile > 0 Then
                'First, we have to see if there is a [fltsim] file in the archive.
                sNewACs = ""
                sFile = sArchive_ExtractionFolder & "\" & ACFromACCfg.FltSimFile
                If FileExists(sFile, False) Then
                    sNewACs = sFile
                Else
                    If sNewACs = "" Then
                        MsgBox("If a text-format file containing the [fltsim] information exists in the archive file for this repaint, please select it when the next screen appears.")
                        sNewACs = GetFileToOpen(sArchive_ExtractionFolder, False, "", "txt", "Select file with the [fltsim] information if one exists")
                        ' Records the chosen file name, so the file need not have the default
                        ' [fltsim] file name.
                        ACFromACCfg.FltSimFile = GetLastPathElement(sNewACs)
                    End If
                End If
            End If
        End If

        'Load in the .cfg file from the archive if it exists
        If sNewACs <> "" Then
            ' Only the first selected folder is used, both as the cfg source and as the copy
            ' target.
            If SelectSingleAircraftFolder(listDests) Then
                'find the next [fltsim] element number
                GetAircraftCfgByPath(listDests(0), list_Archive_CfgFile)
                nNextFltSimNo = NextFltSimItem(list_Archive_CfgFile, nSpecificModel)

                'Get list of [fltsim] elements from the archive
                If ReadTextFile_List(sNewACs, listSource) > 0 Then
                    'Clear any line in the list not beginning with "[fltsim" (after trimming)
                    For lCrtIndex = listSource.Count - 1 To 0 Step -1
                        ' Keeps [fltsim.x] headers and key=value lines. IndexOf("=") <= 0 drops
                        ' lines with no "=" and lines starting with "=".
                        If (listSource(lCrtIndex).Trim.StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) = False) And _
                            (listSource(lCrtIndex).IndexOf("=") <= 0) Then
                            listSource.RemoveAt(lCrtIndex)
                        End If
                    Next

                    'Get a list of the .air files in the aircraft folder
                    For Each sFile In My.Computer.FileSystem.GetFiles(listDests(0), FileIO.SearchOption.SearchTopLevelOnly, "*.air")
                        list_Archive_ACFiles.Add(GetLastPathElement(sFile))
                    Next
                    'Get a list of the model folders in the aircraft folder
                    For Each sFile In My.Computer.FileSystem.GetDirectories(listDests(0), FileIO.SearchOption.SearchTopLevelOnly, "Model.*")
                        ' A "Model.<name>" folder is stored as <name>, the value of its model= line.
                        ' The plain "Model" folder is stored as "*", to pair with CheckInList
                        ' turning an empty value into "*".
                        If GetLastPathElement(sFile).Equals("Model", StringComparison.OrdinalIgnoreCase) Then
                            list_AC_Models.Add("*")
                        Else
                            list_AC_Models.Add(GetLastPathElement(sFile).Substring(6))
                        End If
                    Next
                    'Get the list of the texture folders in the archive to install
                    For Each sFile In My.Computer.FileSystem.GetDirectories(sArchive_ExtractionFolder, FileIO.SearchOption.SearchTopLevelOnly, "texture*")
                        ' Likewise "texture.<name>" as <name> and the plain "texture" folder as "*".
                        If GetLastPathElement(sFile).Equals("Texture", StringComparison.OrdinalIgnoreCase) Then
                            list_AC_Textures.Add("*")
                        Else
                            list_AC_Textures.Add(GetLastPathElement(sFile).Substring(8))
                        End If
                    Next

                    bArchive_HasTitle_Duplicates = False
                    bArchive_MissingAirFile = False
                    bArchive_MissingModels = False
                    bArchive_MissingTextures = False
                    'Check files in archive against files in the aircraft.cfg (merging file set)
                    For i = 0 To listSource.Count - 1
                        'Check the [FLTSIM.*] entry for either the same air file, model or texture folder
                        If listSource(i).Trim.StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) Then
                            'Add a line break between [fltsim.x] entries
                            If i > 0 Then sFile = vbCrLf Else sFile = ""
                            'Refresh the [fltsim.x] number
                            listSource(i) = sFile & "[fltsim." & nNextFltSimNo.ToString & "]"

                            'Check if the "title" already exists in an installed aircraft
                            If GetAircraftCfgByTitle(listACJunk, GetCfgItem(listSource, i, "title"), fTargetFSVer) <> "" Then
                                SaveCfgItem(listSource, i, "title", "")
                                bArchive_HasTitle_Duplicates = True
                            End If

                            'See if the "model" setting for this flight sim refers to a model folder existing in the current aircraft
                            bArchive_MissingModels = (bArchive_MissingModels Or Not CheckInList(GetCfgItem(listSource, i, "model"), list_AC_Models))

                            'See if the "sim" setting for this flight sim refers to a .air file existing in the current aircraft
                            bArchive_MissingAirFile = (bArchive_MissingAirFile Or Not CheckInList(GetCfgItem(listSource, i, "sim") & ".air", list_Archive_ACFiles))

                            'See if the "texture" setting for this flight sim refers to a model folder existing in the current aircraft
                            bArchive_MissingTextures = (bArchive_MissingTextures Or Not CheckInList(GetCfgItem(listSource, i, "texture"), list_AC_Textures))

                            'Increment the [fltsim.x] counters for next batch
                            nNextFltSimNo += 1
                        End If
                    Next

                    'Display errors, if there are any
                    bHasErrors = (bArchive_HasTitle_Duplicates Or bArchive_MissingTextures Or bArchive_MissingAirFile Or bArchive_MissingModels)
                    If bHasErrors Then
                        sFile = "One or more errors of the following types exist:"
                        If bArchive_HasTitle_Duplicates Then sFile &= "   - Duplicate title (archive title cleared)" & vbCrLf
                        If bArchive_MissingModels Then sFile &= "   - Missing Model" & vbCrLf
                        If bArchive_MissingTextures Then sFile &= "   - Missing Texture" & vbCrLf
                        If bArchive_MissingAirFile Then sFile &= "   - Missing Air File" & vbCrLf
                        sFile &= vbCrLf & "Save the repaint archive anyway?"
                        bInstall = (MsgBox(sFile, MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                    Else
                        bInstall = True
                    End If

                    'Save the entries into the aircraft.cfg
                    If bInstall Then
                        'Copy the archive files to the aircraft folder
                        'Need to copy all repaint (texture*) folders from the archive to the aircraft folder
                        If CopyFolders(sArchive_ExtractionFolder, listDests(0), "texture*", False, True) Then
                            ' The trailing blank line keeps the inserted block apart from whatever
                            ' section follows it.
                            listSource.Add("")
                            ' The archive block goes straight after the line at nSpecificModel,
                            ' which NextFltSimItem sets from the target aircraft.cfg.
                            list_Archive_CfgFile.InsertRange(nSpecificModel + 1, listSource)

                            'S: Save the updated aircraft.cfg file
                            bOK = WriteTextFile_List(listDests(0) & "\Aircraft.cfg", list_Archive_CfgFile)
                            'E: Save the updated aircraft.cfg file
                            If bOK Then
                                lbAC.Refresh()
                                MessageBox_NonModal.MsgBox_NonModal("Repaint archive installed" & IIf(bHasErrors, " (with errors)", ""), 0, 2000, False)
                            End If
                        End If
                    End If
                End If
            End If
        Else
            MsgBox("Archive file cannot be installed without ""[FltSim.x]"" data.")
        End If
        ' Always runs, even after a cancel or a failed install, so the fixed extraction folder is
        ' emptied for the next archive.
        DeleteFolder(sArchive_ExtractionFolder, False)

        EnableControls()
    End Sub

    Private Function CheckInList(ByVal sItem As String, ByRef list As List(Of String)) As Boolean
        ' An empty value is treated as "*" so that a missing key matches the bare "Model" folder,
        ' which is recorded as "*" in the model list.
        If sItem = "" Then sItem = "*"
        For Each listItem As String In list
            If listItem.Equals(sItem, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private Sub PassToEnableControls(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            chkMakeSLEntry.CheckedChanged, tbPath_Save.TextChanged, tbName_SLEntry.TextChanged
        EnableControls()
    End Sub

    Private Sub btnSelect_Path_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect_Path_Save.Click
        Dim i As Integer

        i = CompileDialog.Open("", False, False, False, "")
        If (i <> -1) Then
            SetFSVerRBs(rbFS9, rbFSX, i, False)
        End If
        ' Called directly so the scenery checks run even when the path text is unchanged and
        ' TextChanged does not fire.
        tbPath_Save_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub tbPath_Save_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPath_Save.TextChanged
        Dim sName As String = ""

        sPath_Save = tbPath_Save.Text
        ' Save paths inside the simulator's own Scenery\World\Scenery never get a scenery library
        ' entry.
        If sPath_Save.IndexOf("\Scenery\World\Scenery", StringComparison.OrdinalIgnoreCase) = -1 Then
            sSLSceneryFolder = GetFileFolder(sPath_Save)
            ' Strips the trailing "\Scenery" (8 characters), so "D:\AI\Traffic\Scenery" becomes
            ' "D:\AI\Traffic", the folder the library entry points to.
            If sSLSceneryFolder.EndsWith("\Scenery", StringComparison.OrdinalIgnoreCase) Then sSLSceneryFolder = sSLSceneryFolder.Substring(0, sSLSceneryFolder.Length - 8)
            If SceneryLibrary(sSLSceneryFolder, False, sName, False, False) = 0 Then
                    tbName_SLEntry.Text = sName
                    ' An entry may be created only when no existing entry was found; otherwise the
                    ' box shows the existing name.
                    bSLEntryEnabled = (sName = "")
            End If
        Else
            bSLEntryEnabled = False
            tbName_SLEntry.Text = ""
        End If

        EnableControls()
    End Sub

    Private Sub tbPath_Save_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPath_Save.LostFocus
        sPath_Save = tbPath_Save.Text
        ' bSWS is true only when the save path lies under the selected simulator's
        ' Scenery\World\Scenery.
        CompileDialog.bSWS = sPath_Save.StartsWith(GetFSVerPath(rbFS9.Checked, rbFSX.Checked) & "\Scenery\World\Scenery", StringComparison.OrdinalIgnoreCase)
        EnableControls()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sName As String

        ' A result of -1 means the compile dialog did not complete, so no library entry is
        ' attempted.
        If CompileDialog.Open(sPath_Save, False, True, False, GetCfgItem(listCfg, 0, "Airline")) <> -1 Then
            'If the install was successful and the SL name is specified, then attempt to create the SL entry
            If bTargetFSVerInstalled Then
                If (chkMakeSLEntry.Checked AndAlso chkMakeSLEntry.Enabled) Then
                    ' The scenery library file is backed up before it is written.
                    BackupFile(FindSceneryLibrary)
                    SceneryLibrary(sSLSceneryFolder, True, tbName_SLEntry.Text, False, True)
                    sName = ""
                    ' Re-queries the library, so an entry just added disables making another one.
                    SceneryLibrary(sSLSceneryFolder, False, sName, False, False)
                    bSLEntryEnabled = (sName = "")
                    EnableControls()
                End If
            End If
        End If
    End Sub

    Private Sub lbAC_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbAC.MouseMove
        Dim objSizeF As SizeF
        Dim nItemNo As Integer

        nItemNo = lbAC.IndexFromPoint(e.X, e.Y)
        If nItemNo >= 0 Then
            ' The text is remeasured only when the pointer moves onto a different item.
            If nItemNo <> iMouseOverItem Then
                iMouseOverItem = nItemNo
                Using objGraphics As Graphics = lbAC.CreateGraphics()

                    objSizeF = objGraphics.MeasureString(lbAC.Items(iMouseOverItem).ToString, lbAC.Font)
                    ' The tooltip shows only when the text is wider than the box less 25 pixels.
                    If CInt(objSizeF.Width) > lbAC.Size.Width - 25 Then
                        tt.Active = True
                        tt.SetToolTip(lbAC, lbAC.Items(nItemNo).ToString)
                    Else
                        tt.Active = False
                    End If
                End Using
            End If
        Else
            iMouseOverItem = -1
            tt.Active = False
        End If
    End Sub

    'A: 2011.02.03 self-wired events (non-grid)
    Friend Sub RefreshACList()
        Dim i As Integer

        lbAC.BeginUpdate()
        lbAC.Items.Clear()
        nMissingACs = 0
        For i = 0 To listAC_Main.Count - 1
            lbAC.Items.Add(listAC.ACListItem_ToString(listAC_Main.Item(i), rbRefNo.Checked))
            ' Entries with no path are counted as missing, which drives btnRepaints.
            If listAC_Main(i).Path = "" Then nMissingACs += 1
        Next
        lbAC.EndUpdate()
    End Sub

    Private Sub lbAC_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbAC.DrawItem
        Dim brush As Brush = Brushes.Black
        Dim itm As listAC.ACListItem = New listAC.ACListItem
        Dim sItem As String
        Dim nIndex As Integer

        'Draw the background of the ListBox control for each item.
        e.DrawBackground()

        ' Guards against both lists, since the list box and listAC_Main can differ in length while
        ' the list is being rebuilt.
        If ((e.Index >= 0) And (e.Index < lbAC.Items.Count) And (e.Index < listAC_Main.Count)) Then
            sItem = lbAC.Items.Item(e.Index)
            If listAC_Main(e.Index).Path = "" And bShowMissingACs Then
                nIndex = FindInMissingACsList(e.Index)
                If nIndex >= 0 Then
                    ' Only one marker is added, in priority order: repaint first, then archive,
                    ' then URL.
                    If listMissingACs(nIndex).RepaintAvailable Then
                        sItem &= "***"
                    ElseIf listMissingACs(nIndex).ArchiveAvailable Then
                        sItem &= "**"
                    ElseIf listMissingACs(nIndex).URL <> "" Then
                        sItem &= "*"
                    End If
                End If
                ' Missing aircraft are drawn red even when no marker applies.
                brush = Brushes.Red
            Else
                brush = Brushes.Black
            End If

            'Draw the current item text
            e.Graphics.DrawString(sItem, e.Font, brush, e.Bounds, StringFormat.GenericDefault)

            'If the ListBox has focus, draw a focus rectangle around the selected item.
            e.DrawFocusRectangle()
        End If
    End Sub
    'E: 2011.02.03 self-wired events (non-grid)


#Region "File Menu"
        Private Sub mnuFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening
            Dim fok As Boolean

            mnuFile_Reload.Enabled = (sLastFileLoaded <> "")
            fok = (listFP_Main.Count > 0)
            mnuFile_Save.Enabled = (fok AndAlso (Not CheckForChanges("") Or bNewACList) AndAlso sCurrentFPFile <> "" AndAlso sLastFileLoaded.EndsWith(".txt", StringComparison.OrdinalIgnoreCase))
            mnuFile_Merge.Enabled = fok
            mnuFile_SaveAs.Enabled = fok
            tbCheckVisit.Text = ""
        End Sub
        Private Sub mnuFile_Open_Text_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Open_Text.Click
            If CheckForChanges("Load file") Then
                LoadMainFile(GetFileToOpen(sLastTextFile_Dir, False, "Flightplans", "**", "Select Flight Plan File"))
                ' The folder is updated even if no file was chosen.
                sLastFileLoaded_Dir = sLastTextFile_Dir

                Form_Activated(Nothing, Nothing)
            End If
        End Sub
        Private Sub mnuFile_Open_Traffic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Open_Traffic.Click
            If CheckForChanges("Load file") Then
                LoadMainFile(GetFileToOpen(sLastTrafficFile_Dir, False, "Traffic", "bgl", "Select Traffic File"))

                Form_Activated(Nothing, Nothing)
            End If
        End Sub
        Private Sub mnuFile_Reload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Reload.Click
            If CheckForChanges("Reload file") Then
                ReloadLastFile(listFP_Main, listAC_Main, listAP_Main, True)

                Form_Activated(Nothing, Nothing)
            End If
        End Sub
        Private Sub mnuFile_Merge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Merge.Click
            LoadFile(GetFileToOpen(sLastFileLoaded_Dir, False, "Flightplans", "**", "Select File to Merge"), listFP_Main, listAC_Main, listAP_Main)

            Form_Activated(Nothing, Nothing)
        End Sub
        Private Sub mnuFile_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_SaveAs.Click, mnuFile_Save.Click
            'Validate the file as part of the save process
            If ValidateListsForSave(listFP_Main, listAC_Main, listAP_Main, Nothing, Nothing, -1) Then SaveToFile(sCurrentFPFile, (sender Is mnuFile_SaveAs), Nothing, Nothing, False)
        End Sub

        Private Sub mnuFile_Traffic_Convert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_Convert.Click
            TrafficFiles.DoTrafficFiles(1, Nothing, Nothing)
        End Sub
        Private Sub mnuFile_Traffic_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_Validate.Click
            TrafficFiles.DoTrafficFiles(8, Nothing, Nothing)
        End Sub
        Private Sub mnuFile_Traffic_Find_FS9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_FindFS9.Click
            TrafficFiles.DoTrafficFiles(3, Nothing, Nothing)
        End Sub
        Private Sub mnuFile_Traffic_Restore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_Restore.Click
            TrafficFiles.DoTrafficFiles(6, Nothing, Nothing)
        End Sub
        Private Sub mnuFile_CheckVisit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_CheckVisit.Click
            CheckVisit((tbCheckVisit.Text))
        End Sub
        Private Sub mnuFile_UsedACs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_MissingACs.Click, mnuFile_Traffic_IsACUsed.Click, _
                                        mnuFile_Traffic_WhereACUsed.Click, mnuFile_Traffic_UnusedACs.Click
            Dim cmd As Integer

            If sender Is mnuFile_Traffic_IsACUsed Then
                cmd = 4
            ElseIf sender Is mnuFile_Traffic_WhereACUsed Then
                cmd = 7
            ElseIf sender Is mnuFile_Traffic_MissingACs Then
                cmd = 5
            Else
                ' Any other sender, that is the unused-aircraft item, falls through to this
                ' command.
                cmd = 9
            End If
            HandleTrafficFileFunctions(cmd)
        End Sub
        Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
            Me.Close()
        End Sub
#End Region
#Region "FP menu"
    Private Sub mnuFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP.DropDownOpening
        If FPEditor.FPEditorVisible() Then
            mnuFP_EditList.Text = "Show &FP Editor"
        Else
            mnuFP_EditList.Text = "Open &FP Editor"
        End If

        Dim fok As Boolean = (listFP_Main.Count > 0)
        mnuFP_Validate.Enabled = fok
        mnuFP_Convert.Enabled = fok
        mnuFP_Subset.Enabled = fok
        mnuFP_Advance.Enabled = fok
        mnuFP_Retard.Enabled = fok
        mnuFP_AdjustDays.Enabled = fok
        mnuFP_ArrDep.Enabled = fok
        mnuFP_Normalize.Enabled = fok
        mnuFP_AdjustETA.Enabled = fok
        mnuFP_AdjustETD.Enabled = fok
    End Sub
#End Region
End Class
