' Menu and context-menu handlers for the main form. Each handler either opens a dialog or editor
' or runs an operation over the shared lists listFP_Main, listAC_Main and listAP_Main. The bulk
' time commands first call FPEditor.SaveCurrentChanges and go ahead only when it returns True. The
' DropDownOpening handlers recompute enabled and checked states from list counts and global flags
' on every opening, and the option Click handlers copy the items' check states back into those
' flags. Aircraft context-menu commands act on the row held in iMouseOverItem. The two scenery
' functions locate scenery.cfg and then search, append to or remove its [Area.] blocks.
Imports System.ComponentModel

Partial Friend Class Main_Panel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If the flight plan editor is already open, its visibility is toggled; otherwise it is opened
    ''' with -1, the same argument the aircraft Edit List command passes.
    ''' </summary>
    Private Sub mnuFP_EditList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFP_EditList.Click

        If FPEditor.FPEditorOpen Then
            FPEditor.FPEditorShow_Toggle()
        Else
            FPEditor.Open(-1)
        End If

    End Sub

    ''' <summary>
    ''' Runs ValidateFP on every flight plan, collecting error text in oListMsg. The same departure
    ''' and arrival airport lists go to each call and then to ListMissingACsAndAPs, which fills the
    ''' missing-airport and missing-aircraft lists reported alongside the errors.
    ''' </summary>
    Private Sub mnuFP_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Validate.Click

        Dim iFP As Integer

        Dim oListFP_Dep_APs As New List(Of Integer) From {}
        Dim oListFP_Arr_APs As New List(Of String) From {}

        'Return any missing APs:
        Dim oListFP_APs_Missing As List(Of Integer)
        Dim oListFP_AC_Missing As List(Of String)

        Dim sMsg As String
        Dim sMsgTitle As String
        Dim sTrailer As String

        Dim oListMsg As List(Of String)

        oListFP_APs_Missing = New List(Of Integer)
        oListFP_AC_Missing = New List(Of String)
        oListMsg = New List(Of String)

        ' The counter is 1-based: the first plan in listFP_Main is passed as 1 and the tenth as
        ' 10.
        iFP = 1
        For Each oFP As ListFP.FPListItem In listFP_Main
            ValidateFP(oFP, listAC_Main, listAP_Main, fTargetFSVer, iFP, oListMsg, oListFP_Dep_APs, oListFP_Arr_APs, False, True)
            iFP += 1
        Next

        ListMissingACsAndAPs(listAC_Main, listAP_Main, oListFP_Dep_APs, oListFP_Arr_APs, oListFP_APs_Missing, oListFP_AC_Missing)

        ' Only the error messages decide which dialog appears; when oListMsg is empty, the missing
        ' lists are not shown at all.
        If oListMsg.Count > 0 Then
            sMsg = "The Flight Plan List contains the following errors. (Reports of missing airports are advisory only " &
                vbCrLf & "and will not affect operation of the flight plans except at those airports.):"
            sMsgTitle = "Validation Report"
            sTrailer = ""
            OutputListMsg(oListMsg, sMsg, sMsgTitle, oListFP_APs_Missing, oListFP_AC_Missing, sTrailer)
        Else
            MsgBox("Flight Plan List validates without error.")
        End If

    End Sub

    ''' <summary>
    ''' Converts the whole list in place, then notifies the editor with the same (1, True, -2)
    ''' arguments used for airport and aircraft list changes.
    ''' </summary>
    Private Sub mnuFP_ConvertFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Convert.Click

        ConvertFPList9ToX(listFP_Main, listAC_Main, listAP_Main)
        FPEditor.FPListChanged(1, True, -2)

    End Sub

    Private Sub mnuFP_Subset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Subset.Click

        Subset.Open()
        ' Clears the current file name once the subset dialog returns, so the loaded list is no
        ' longer associated with a file.
        sCurrentFPFile = ""

    End Sub

    Private Sub mnuFP_ArrDep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_ArrDep.Click

        Dim iFP_Select As Integer        'the listFP Index into listFP_Main

        ' Arr_Dep.Open returns an index into listFP_Main; a negative value or one at or past Count
        ' opens nothing.
        iFP_Select = Arr_Dep.Open()

        If iFP_Select >= 0 AndAlso iFP_Select < listFP_Main.Count Then
            FPEditor.Open(iFP_Select)
        End If

    End Sub

    Private Sub mnuFP_AdjustETAs(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFP_AdjustETA.Click

        ' Both the confirmation and the save gate the adjustment: Cancel or a failed save leaves
        ' every plan unchanged.
        If MsgBox("Please confirm that the ETAs for all flight plans are to be adjusted.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            If FPEditor.SaveCurrentChanges(True, False) Then

                'Need to pass 0 arguments explicitly for this one, since the alternate/optional argument version is needed by another version of AdjustETAforCruiseSpeed
                ListFP.AdjustETAforCruiseSpeed(Nothing)

                MsgBox_NonModal("Flight plans updated.", 0, 2000, False)
            Else
                Exit Sub
            End If
        End If

    End Sub

    Private Sub mnuFP_AdjustETDs(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFP_AdjustETD.Click

        ' Same gating as the ETA command: nothing is adjusted unless the user confirms and the
        ' pending edits save.
        If MsgBox("Please confirm that the ETD for all flight plans are to be adjusted based on minimum sit-time", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            If FPEditor.SaveCurrentChanges(True, False) Then

                'Need to pass 0 arguments explicitly for this one, since the alternate/optional argument version is needed by another version of AdjustETDsForSitTime
                ListFP.AdjustETDsForSitTime(Nothing)

                MsgBox_NonModal("Flight plans updated.", 0, 2000, False)
            Else
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Advance and Retard share this handler and the sender picks the sign: Advance passes -60 to
    ''' AdjustFPTimes and Retard passes +60. No completion notice is shown, unlike the ETA and ETD
    ''' commands.
    ''' </summary>
    Private Sub mnuFP_AdjustTime(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFP_Advance.Click, mnuFP_Retard.Click

        Dim iSign As Integer

        If MsgBox("Please confirm that the ETAs for all flight plans are to be adjusted.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            If FPEditor.SaveCurrentChanges(True, False) Then

                If sender Is mnuFP_Advance Then
                    iSign = -60
                Else
                    iSign = 60
                End If

                ListFP.AdjustFPTimes(iSign)

            Else
                Exit Sub
            End If
        End If

    End Sub

    Private Sub mnuFP_AdjustFSXDays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_AdjustDays.Click

        ' Unlike the other bulk time commands there is no confirmation prompt, and
        ' SaveCurrentChanges gets False as its first argument.
        If FPEditor.SaveCurrentChanges(False, False) Then
            ListFP.AdjustFSXDays()
        End If

    End Sub

    Private Sub mnuFP_Normalize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Normalize.Click

        ActivityLevel.Open()

    End Sub

    Private Sub mnuFP_Sit_Minimum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Sit_Minimum.Click

        ' Negation flips the sign but keeps the magnitude, so 45 becomes -45 and a second click
        ' restores 45.
        nSit_Minimum *= (-1)

    End Sub

    Private Sub tbSit_Minimum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSit_Minimum.LostFocus

        ' Checks the typed value when the box loses focus, passing the menu item's current check
        ' state and the label used in messages.
        UserInput_Integer_Positive_Checked_Menu(tbSit_Minimum, nSit_Minimum, mnuFP_Sit_Minimum.Checked, "Minimum sit-time")

    End Sub

    Private Sub mnuFP_ETDPreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_ETDPreset.Click

        nETDPreset *= (-1)

    End Sub

    Private Sub tbETDPreset_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbETDPreset.LostFocus

        UserInput_Integer_Positive_Checked_Menu(tbETDPreset, nETDPreset, mnuFP_ETDPreset.Checked, "ETD preset")

    End Sub

    ''' <summary>
    ''' Runs on every DropDownOpening, so enabled states follow the current lists. bEnabled carries
    ''' from group to group. For example, with aircraft loaded but no flight plans, Edit List (and,
    ''' when installed, Restore Cruise) are enabled, while Missing ACs, Missing Texture and Delete
    ''' Unused stay disabled.
    ''' </summary>
    Private Sub mnuAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAC.DropDownOpening

        Dim bEnabled As Boolean

        'Enable/disable each mnuAC items 
        mnuAC_OpenEditor.Enabled = bTargetFSVerInstalled

        'Second group: require non-null listAC
        bEnabled = listAC_Main.Count > 0
        mnuAC_EditList.Enabled = bEnabled
        ' From here bEnabled also needs bTargetFSVerInstalled, and that need carries into the
        ' third group below.
        bEnabled = bEnabled And bTargetFSVerInstalled
        mnuAC_RestoreCruise.Enabled = bEnabled

        'Third group: require non-null listAC, listFP
        bEnabled = bEnabled AndAlso (listFP_Main.Count > 0)
        mnuAC_MissingACs.Enabled = bEnabled
        mnuAC_MissingTexture.Enabled = bEnabled

        'Last group: require non-null listFP
        mnuAC_DeleteUnused.Enabled = listFP_Main.Count > 0

    End Sub

    ''' <summary>
    ''' Opens the same flight plan editor with -1, exactly as the Flight Plan menu does when the
    ''' editor is closed.
    ''' </summary>
    Private Sub mnuAC_EditList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_EditList.Click

        FPEditor.Open(-1)

    End Sub

    Private Sub mnuAC_OpenEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_OpenEditor.Click

        AircraftEditor.Open(-1, False)

    End Sub

    Private Sub mnuAC_Duplicates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_CheckDuplicates.Click

        CheckDuplicateACs(fTargetFSVer)

    End Sub

    Private Sub mnuAC_MissingACs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_MissingACs.Click

        MissingACs.Open(0, True)

    End Sub

    Private Sub mnuAC_MissingTexture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_MissingTexture.Click

        Dim iIndex As Integer

        Dim oListMsg As New List(Of String) From {}
        Dim oListMissingTextures As New List(Of String) From {}

        CheckMissingACs(Nothing, oListMissingTextures, fTargetFSVer)

        ' Each missing folder becomes an indented line under a heading, and all of them are shown
        ' together in OutputMsg; an empty result gives only a brief non-modal notice.
        If oListMissingTextures.Count > 0 Then
            oListMsg.Add("The following texture folders for the indicated AI aircraft are missing:")

            For iIndex = 0 To oListMissingTextures.Count - 1
                oListMsg.Add("   - " & oListMissingTextures(iIndex))
            Next

            OutputMsg(oListMsg)
        Else
            MsgBox_NonModal("All required textures are available for " & sTargetFSVer & " aircraft (except those for missing aircraft, if any)", 0, 2000, False)
        End If

    End Sub

    Private Sub mnuAC_RestoreCruise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_RestoreCruise.Click

        listAC.RestoreCruiseSpeeds()

    End Sub

    Private Sub mnuAC_DeleteUnused_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_DeleteUnused.Click

        listAC.DeleteAC_Unused(listAC_Main)

    End Sub

    Private Sub mnuAC_Renumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_Renumber.Click

        listAC.RenumberAircraft(lbAC.SelectedIndex, rbTitle.Checked)

    End Sub

    Private Sub mnuAP_GetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAP_GetInfo.Click

        listAP.OpenGetAirportInfo(-1)

    End Sub

    Private Sub mnuAP_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAP_Editor.Click

        OpenAirportEditor("")
        ' The flight plan editor is notified once OpenAirportEditor returns, using the same (1,
        ' True, -2) arguments as the other list-change notifications.
        FPEditor.APListChanged(1, True, -2)

    End Sub

    Private Sub mnuAP_GetAirports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAP_GetAirports.Click

        CollectAirports.Open()
        ' The airport list is reloaded after the collection dialog returns, and
        ' MakeAirportIndicesLists runs after GetAirportList so the index lists are built from the
        ' newly loaded airports.
        listAirport.GetAirportList()
        listAirport.MakeAirportIndicesLists()
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOptions.DropDownOpening

        ' Check marks are copied from the global flags on every opening; Updates shows the inverse
        ' of bNoUpdateOnStartup.
        mnuOptions_OpenFPEditor.Checked = bOpenEditorOnStartup
        mnuOptions_Reload.Checked = bReloadOnStartup
        mnuOptions_Updates.Checked = Not bNoUpdateOnStartup
        mnuOptions_ShowMissingACs.Checked = bShowMissingACs
        mnuOptions_Backup.Checked = bBackupFiles
        mnuOptions_SuppressWarnings.Checked = bSuppressWarnings
        mnuOptions_IDNonStockAPs.Checked = bIDNonStockAPs
        mnuOptions_CompileRaw.Checked = bCompileRaw
        mnuOptions_AllDrives.Checked = bAccessAllDrives

    End Sub

    Private Sub mnuOptions_Open_FPEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_OpenFPEditor.Click

        ' Each option handler reads the item's Checked state after the click, so the flag changes
        ' only if the item toggles its own check when clicked.
        bOpenEditorOnStartup = mnuOptions_OpenFPEditor.Checked

    End Sub

    Private Sub mnuOptions_Reload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_Reload.Click

        bReloadOnStartup = mnuOptions_Reload.Checked

    End Sub

    Private Sub mnuOptions_NoBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_Backup.Click

        bBackupFiles = mnuOptions_Backup.Checked

    End Sub

    Private Sub mnuOptions_NoShowMissingACs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_ShowMissingACs.Click

        bShowMissingACs = mnuOptions_ShowMissingACs.Checked
        ' The only option handler here that also redraws the aircraft list straight away.
        RefreshACList()

    End Sub

    Private Sub mnuOptions_SuppressWarnings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_SuppressWarnings.Click

        bSuppressWarnings = mnuOptions_SuppressWarnings.Checked

    End Sub

    Private Sub mnuOptions_NoUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_Updates.Click

        ' Stored inverted: a checked Updates item means bNoUpdateOnStartup is False.
        bNoUpdateOnStartup = Not mnuOptions_Updates.Checked

    End Sub

    Private Sub mnuOptions_CompileRaw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_CompileRaw.Click

        bCompileRaw = mnuOptions_CompileRaw.Checked

    End Sub

    Private Sub mnuOptions_IDNonStockAPs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_IDNonStockAPs.Click

        bIDNonStockAPs = mnuOptions_IDNonStockAPs.Checked

    End Sub

    Private Sub mnuOptions_AllDrives_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions_AllDrives.Click

        bAccessAllDrives = mnuOptions_AllDrives.Checked

    End Sub

    Private Sub mnuHelp_Installer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Installer.Click

        Dim sFPInstallerPath As String

        ' The page is looked for beside the executable; if it cannot be launched, the exception
        ' message is shown instead.
        sFPInstallerPath = Application.StartupPath & "\AIFP Installer.htm"

        Try
            System.Diagnostics.Process.Start(sFPInstallerPath)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub mnuHelp_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_UserManual.Click

        Dim strHelpFileName As String

        strHelpFileName = Application.StartupPath & "\AI Flight Planner.htm"

        Try
            System.Diagnostics.Process.Start(strHelpFileName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub mnuHelp_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_About.Click

        AboutBox.Open()

    End Sub

    Private Sub mnuHelp_CheckUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_CheckUpdate.Click

        CheckForUpdate.Start(True)

    End Sub

    ''' <summary>
    ''' Builds the aircraft context menu for the row under the mouse; a negative iMouseOverItem
    ''' cancels the menu so it does not appear. iACMissing is that row's position in listMissingACs,
    ''' or negative when the aircraft is not listed there, so Show is enabled only for unlisted
    ''' aircraft and Install, Download and Assign only for listed ones.
    ''' </summary>
    Private Sub cmnuAC_Open(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmnuAC.Opening

        Dim iACMissing As Integer

        If iMouseOverItem >= 0 Then
            iACMissing = FindInMissingACsList(iMouseOverItem)

            cmnuAC_Show.Enabled = (bTargetFSVerInstalled And iACMissing < 0)
            ' Delete is disabled when the list holds a single aircraft, and Replace needs a
            ' non-empty Path on the hovered item.
            cmnuAC_Delete.Enabled = (listAC_Main.Count > 1)
            cmnuAC_Substitute.Enabled = bTargetFSVerInstalled
            cmnuAC_Modify.Enabled = bTargetFSVerInstalled
            cmnuAC_Replace.Enabled = (iMouseOverItem >= 0 AndAlso listAC_Main(iMouseOverItem).Path <> "")

            'Must have download info loaded either from master list or individual aircraft file, and it must be selected
            If listMissingACs.Count > 0 Then
                ' The three download-related items are hidden entirely when listMissingACs is
                ' empty. Otherwise they are shown but enabled only for a listed aircraft: Install
                ' also needs RepaintAvailable, and Download needs a non-empty URL.
                cmnuAC_Install.Visible = True
                cmnuAC_Download.Visible = True
                cmnuAC_Assign.Visible = True
                cmnuAC_Install.Enabled = iACMissing >= 0 AndAlso listMissingACs(iACMissing).RepaintAvailable
                cmnuAC_Download.Enabled = iACMissing >= 0 AndAlso (listMissingACs(iACMissing).URL <> "")
                cmnuAC_Assign.Enabled = iACMissing >= 0
            Else
                cmnuAC_Install.Visible = False
                cmnuAC_Download.Visible = False
                cmnuAC_Assign.Visible = False
            End If

        Else
            e.Cancel = True
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Show and Modify make the same editor call, differing only in the second argument, which is
    ''' True just for Modify.
    ''' </summary>
    Private Sub cmnuAC_Show_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuAC_Modify.Click, cmnuAC_Show.Click

        Dim sAC_Old As listAC.ACListItem

        If iMouseOverItem >= 0 Then
            sAC_Old = listAC_Main(iMouseOverItem)

            'Force clicked AC to load (regardless of which command is selected) - also has effect of selecting parent aircraft
            AircraftEditor.Open(iMouseOverItem, sender Is cmnuAC_Modify)
            ' Compares the list item before and after the editor; the change notification is sent
            ' only while the same object still sits at that index.
            If listAC_Main(iMouseOverItem) Is sAC_Old Then

                'Run adjustments for AC changes (in case steam gauge or Glider were changed
                FPEditor.ACListChanged(1, True, -2)
            End If

            'This repopulates the ListBox and sets up for index mnuValidate
            RefreshACList()
        End If
        Exit Sub

    End Sub

    Private Sub cmnuAC_Substitute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAC_Substitute.Click

        'Change it
        Dim screenPosition As Point = Location
        ' Positions the substitution dialog relative to the form. For example, a form at (100,
        ' 200) that is 800 wide gives (890, 250), just inside its top-right corner.
        screenPosition.X += Width - 10
        screenPosition.Y += 50
        MissingACs.SubstituteAC(iMouseOverItem, screenPosition, False)

        RefreshACList()

    End Sub

    Private Sub cmnuAC_Download_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAC_Download.Click

        Dim listRepaint_Selected As New List(Of Integer)

        If iMouseOverItem >= 0 Then
            ' The download list holds a single index: the hovered aircraft's entry in
            ' listMissingACs. Repaints are rescanned once the download call returns.
            listRepaint_Selected.Add(FindInMissingACsList(iMouseOverItem))
            MissingACs.Download(listRepaint_Selected)
            ScanRepaints(False)
        End If
    End Sub

    Private Sub cmnuAC_Assign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAC_Assign.Click

        Dim iRepaint As Integer

        If iMouseOverItem >= 0 Then
            iRepaint = FindInMissingACsList(iMouseOverItem)

            'Ask for the file
            MissingACs.AssignRepaint(iRepaint)
            ' Rescans repaints after the assignment, as Download does.
            ScanRepaints(False)
        End If

    End Sub

    Private Sub cmnuAC_Install_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAC_Install.Click

        Dim iRepaint As Integer

        iRepaint = FindInMissingACsList(iMouseOverItem)
        ' Install does nothing when the hovered aircraft has no entry in listMissingACs.
        If iRepaint >= 0 Then
            MissingACs.InstallRepaint(listMissingACs(iRepaint), False)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the hovered aircraft with another aircraft already in the list. The loop keeps
    ''' prompting until a known AC# is entered or the answer is empty.
    ''' </summary>
    Private Sub cmnuAC_Replace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAC_Replace.Click

        Dim iAC_RefNo_IsNew, iAC_RefNo_ToBeRemoved As Integer
        Dim sUserInput As String

        If iMouseOverItem >= 0 Then

            'Get the RefNo of the item to be replaced
            iAC_RefNo_ToBeRemoved = listAC_Main(iMouseOverItem).RefNo
            sUserInput = ""

            Do
                ' sUserInput carries the previous error text into the next prompt, so after a bad
                ' entry the prompt begins with "There is no AC#...".
                sUserInput = InputBox(sUserInput & "Please enter an AC# in the Aircraft List to replace AC#" & iAC_RefNo_ToBeRemoved.ToString & " in flightplans that use it")
                If sUserInput = "" Then
                    Exit Do
                Else
                    ' Val reads the leading number, so "12abc" gives 12 and "abc" gives 0. The
                    ' result is looked up as a RefNo, not as a list index.
                    iAC_RefNo_IsNew = CInt(Val(sUserInput))
                    If listAC.GetACListIndex_RefNo(listAC_Main, iAC_RefNo_IsNew) < 0 Then
                        sUserInput = "There is no AC#" & iAC_RefNo_IsNew.ToString & " in the Aircraft List.  "
                    Else
                        'Remove the AC from listAC_Main and replace AC#RefNo with the new one in all FP items
                        listAC.DeleteACListItem_Index(listAC_Main, iMouseOverItem, True)
                        ' The old RefNo was read before the row was deleted; every flight plan
                        ' using it is then switched to the new RefNo.
                        Call ListFP.SwapFPACRefNo(listFP_Main, iAC_RefNo_ToBeRemoved, iAC_RefNo_IsNew, True, True)
                        sUserInput = ""
                        Exit Do
                    End If
                End If
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Removes the hovered aircraft's section from its aircraft.cfg on disk, after confirmation,
    ''' and only for items with a non-empty Path.
    ''' </summary>
    Private Sub cmnuAC_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAC_Delete.Click

        Dim oAC As listAC.ACListItem
        Dim bSuccess As Boolean
        Dim iEndOfAC, iSectionIndex As Integer
        Dim oACFileLines As New List(Of String) From {}

        bSuccess = False
        If iMouseOverItem >= 0 Then
            oAC = listAC_Main(iMouseOverItem)

            'Delete existing stock AC
            If oAC.Path <> "" AndAlso MsgBox("Please confirm the existing """ & oAC.Title & """ is to be deleted.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

                If GetAircraftCfgByPath(oAC.Path, oACFileLines) Then
                    ' FindAIData locates the section for this title; a negative result leaves the
                    ' file untouched and bSuccess False.
                    iSectionIndex = FindAIData(oACFileLines, oAC.Title)

                    'Total deletion
                    If iSectionIndex >= 0 Then
                        iEndOfAC = FindCfgSectionEnd(oACFileLines, iSectionIndex)
                        ' Lines are removed from the section end back to its start, so each
                        ' removal leaves the indices still to be removed unchanged; a section
                        ' spanning 10 to 14 removes 14, 13, 12, 11 and then 10.
                        For iSectionIndex = iEndOfAC To iSectionIndex Step -1
                            oACFileLines.RemoveAt(iSectionIndex)
                        Next iSectionIndex

                        bSuccess = SaveAircraftCfg(oAC.Path, oACFileLines)
                        ' Clearing Path means the item no longer qualifies for Delete or Replace
                        ' in the context menu.
                        listAC_Main(iMouseOverItem).Path = ""
                    End If
                End If
            End If
        End If

        ' Every route that does not end in a successful save, including a cancelled confirmation,
        ' shows this message.
        If bSuccess = False Then
            MsgBox("This item could not be replaced.")
            Exit Sub
        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns the full path of scenery.cfg for the selected simulator, or an empty string. FS9
    ''' takes it straight from its install folder. FSX tries a fixed folder first, then the common,
    ''' user and local-user application data paths, each trimmed back to just after a \Roaming\,
    ''' \AppData\ or \APPLICATION DATA\ segment, with Microsoft\FSX\scenery.cfg appended. The first
    ''' candidate that exists is returned, and running out of candidates returns empty.
    ''' </summary>
    Private Function FindSceneryLibrary() As String

        Dim iIndex, iIndex1 As Integer
        Dim bFound As Boolean
        Dim aLines() As String = Nothing
        Dim sSceneryPath As String
        Dim sBasePath As String

        'This routine returns the scenery.cfg path or null string on missing path
        bFound = False
        sSceneryPath = ""

        sBasePath = GetFSVerPath(rbFS9.Checked, rbFSX.Checked)
        If sBasePath <> "" Then

            'Load the scenery.cfg file
            If rbFS9.Checked And (sPath_FS9 <> "") Then
                sSceneryPath = sBasePath & "\scenery.cfg"
            ElseIf rbFSX.Checked And (sPath_FSX <> "") Then
                ' Candidate 0 is this literal folder with no trimming; iIndex1 starts at 0, so the
                ' first pass appends the file name directly.
                sSceneryPath = "C:\ProgramData\"
                iIndex = 0
                iIndex1 = 0
                Do
                    If iIndex >= 1 Then
                        Select Case iIndex
                            Case 1 : sSceneryPath = Application.CommonAppDataPath
                            Case 2 : sSceneryPath = Application.UserAppDataPath.ToUpper
                            Case 3 : sSceneryPath = Application.LocalUserAppDataPath.ToUpper
                            Case Is > 3
                                'FSX not installed
                                Return ""
                        End Select

                        ' Trimming keeps the segment and its closing backslash: the cut length is
                        ' the match position plus the segment length, 9 for \Roaming\ and
                        ' \AppData\ and 18 for \APPLICATION DATA\. A match at position 20
                        ' therefore keeps the first 29 characters.
                        iIndex1 = sSceneryPath.LastIndexOf("\Roaming\", StringComparison.OrdinalIgnoreCase)
                        If iIndex1 >= 0 Then
                            sSceneryPath = (sSceneryPath & " ").Substring(0, iIndex1 + 9).Trim
                        Else
                            iIndex1 = sSceneryPath.LastIndexOf("\AppData\", StringComparison.OrdinalIgnoreCase)
                            If iIndex1 >= 0 Then
                                sSceneryPath = (sSceneryPath & " ").Substring(0, iIndex1 + 9).Trim
                            Else
                                iIndex1 = sSceneryPath.LastIndexOf("\APPLICATION DATA\", StringComparison.OrdinalIgnoreCase)
                                If iIndex1 >= 0 Then
                                    sSceneryPath = (sSceneryPath & " ").Substring(0, iIndex1 + 18).Trim
                                End If
                            End If
                        End If
                    End If

                    ' When no segment matched, iIndex1 is negative and this candidate is skipped;
                    ' Case Is > 3 ends the search after the last candidate.
                    If iIndex1 >= 0 Then
                        sSceneryPath &= "Microsoft\FSX\scenery.cfg"
                        If FileExists(sSceneryPath, False) Then
                            Exit Do
                        End If
                    End If
                    iIndex += 1
                Loop
            End If
        Else
            sSceneryPath = ""
        End If

        Return sSceneryPath

    End Function

    ''' <summary>
    ''' Works on the [Area.NNN] blocks of scenery.cfg in three modes. Search, with neither flag set,
    ''' returns 0 and copies a matched Title into sTitle when sTitle is not Nothing. bCreate appends
    ''' a new block and returns 1 on a successful write. bDelete blanks each confirmed matching
    ''' block, compacts and rewrites the file, and returns 1. A missing path, an empty sLocal, an
    ''' unreadable file or a failed write returns -1, and a delete with nothing confirmed returns 0.
    ''' </summary>
    Private Function SceneryLibrary(ByVal sLocal As String, ByVal bCreate As Boolean, ByRef sTitle As String,
                        ByVal bDelete As Boolean, ByVal bEnable As Boolean) As Integer

        'This routine either searches for or creates/overwrites entries in the scenery.cfg file.  If it is searching, it searches
        'for an entry that Local = sLocal and assigns the Title to sTitle.
        'If bCreate, it writes the entry setting Local = sLocal and Title = sTitle, Layer = highest Layer used + 1, and Active
        'state depending on argument bEnable.

        'This routine returns 0 if successful, 1 if  the requested action(s) was performed, -1 if not

        Dim strTitle, strLine, strText, sRemote As String
        Dim iAreaIndex, iLinesIndex, iIndex, iDeleteEnd, iHighAreaNo, iHighLayerNo As Integer
        Dim bFound As Boolean
        Dim aLines() As String = Nothing
        Dim sBasePath As String
        Dim sSceneryPath As String

        bFound = False
        strTitle = ""
        sSceneryPath = FindSceneryLibrary()

        If sSceneryPath <> "" And sLocal <> "" Then

            'Read the text of the scenery.cfg file into aLines
            If ReadTextFile_Line(sSceneryPath, aLines) > 0 Then
                sBasePath = GetFSVerPath(rbFS9.Checked, rbFSX.Checked)

                iHighAreaNo = 0
                iHighLayerNo = 0
                iAreaIndex = -1
                iLinesIndex = 0
                iDeleteEnd = -1

                'Search for the point for insertion of the new entry:
                Do While iLinesIndex < aLines.Count
                    strLine = aLines(iLinesIndex).Trim()
                    ' An Area header records its line index, so the Local, Remote and Layer lines
                    ' that follow belong to the most recent block. The highest number read after
                    ' "[Area." is also kept for numbering a new block.
                    If strLine.TrimStart(Nothing).StartsWith("[Area.", StringComparison.OrdinalIgnoreCase) Then
                        iAreaIndex = iLinesIndex
                        iHighAreaNo = Math.Max(iHighAreaNo, MakeInt(strLine.Substring(6), ""))
                    ElseIf strLine.TrimStart(Nothing).StartsWith("Local", StringComparison.OrdinalIgnoreCase) OrElse
                        strLine.TrimStart(Nothing).StartsWith("Remote", StringComparison.OrdinalIgnoreCase) Then
                        strText = GetStringValue(strLine, False)
                        ' Matching is by prefix, case-insensitive, against the stored Remote path,
                        ' the stored relative path and that path rooted at the simulator folder.
                        ' One sLocal can therefore match several areas under the same folder.
                        If strText.StartsWith(sLocal, StringComparison.OrdinalIgnoreCase) OrElse
                            (sBasePath & "\" & strText).StartsWith(sLocal, StringComparison.OrdinalIgnoreCase) Then

                            'This one matches the requested REL path - get the title for reporting, delete it, or break on match
                            'First find the Title - should be the next entry, but we will not depend on this
                            iIndex = iAreaIndex + 1
                            Do Until iIndex >= aLines.Count OrElse
                                aLines(iIndex).TrimStart(Nothing).StartsWith("[Area.", StringComparison.OrdinalIgnoreCase)

                                ' The Title search stops at the first Title line or at the next
                                ' block header.
                                If aLines(iIndex).TrimStart(Nothing).StartsWith("Title", StringComparison.OrdinalIgnoreCase) Then Exit Do
                                iIndex += 1
                            Loop

                            If aLines(iIndex).TrimStart(Nothing).StartsWith("Title", StringComparison.OrdinalIgnoreCase) Then
                                strTitle = GetStringValue(aLines(iIndex).Trim(), False)
                            End If

                            'Found the one to be deleted or report on 
                            If bDelete And iAreaIndex >= 0 Then
                                ' Each matching block is confirmed on its own, so one sLocal
                                ' prefix can delete some blocks and keep others.
                                If MsgBox("Scenery Library item for """ & strTitle & """ to be deleted. OK?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                                    'Set beginning of block to be deleted
                                    If iDeleteEnd = -1 Then iDeleteEnd = iIndex
                                    ' Deletion blanks each line from the header up to the next
                                    ' header instead of removing it, so line indices stay valid
                                    ' for the rest of the scan. The first recorded iDeleteEnd is
                                    ' where compaction starts later.
                                    iIndex = iAreaIndex
                                    Do
                                        aLines(iIndex) = ""
                                        iIndex += 1
                                    Loop Until iIndex >= aLines.Count OrElse
                                        aLines(iIndex).TrimStart(Nothing).StartsWith("[Area.", StringComparison.OrdinalIgnoreCase)
                                End If

                                ' The outer scan carries on from iLinesIndex, so later blocks are
                                ' still checked for further matches.
                                iIndex += 1
                                'Continue scan for duplicates

                            ElseIf sLocal.Equals(strText, StringComparison.OrdinalIgnoreCase) Then
                                ' In search and create modes an exact match, on the stored text or
                                ' on that text rooted at the simulator folder, ends the scan; a
                                ' prefix-only match lets it continue.
                                Exit Do
                            ElseIf sLocal.Equals(sBasePath & "\" & strText, StringComparison.OrdinalIgnoreCase) Then
                                Exit Do
                            End If
                        End If
                    ElseIf bCreate AndAlso strLine.TrimStart(Nothing).StartsWith("Layer", StringComparison.OrdinalIgnoreCase) Then
                        'This is not the one being sought, but may be a later iteration in the scan, check for last Layer
                        iHighLayerNo = Math.Max(iHighLayerNo, CInt(GetNumericValue(strLine, False)))
                    End If
                    iLinesIndex += 1
                Loop

                'Return the results
                If bCreate Then

                    'Create a new entry
                    If sLocal.StartsWith(sBasePath) Then
                        ' A path under the simulator folder is stored relative, in Local. For
                        ' example, base "D:\FS9" and sLocal "D:\FS9\Addon Scenery\X" give Local
                        ' "Addon Scenery\X" and an empty Remote; any other path goes into Remote
                        ' with Local empty.
                        sLocal = sLocal.Substring(sBasePath.Length + 1).TrimEnd(Nothing)  'drop scenery library path & "\"
                        sRemote = ""
                    Else
                        sRemote = sLocal
                        sLocal = ""
                    End If
                    ' The block is appended after a blank line. For example, highest Area 12 and
                    ' highest Layer 40 give "[Area.013]" and "Layer=41"; Layer lines are counted
                    ' only in create mode.
                    strText = vbCrLf & "[Area." & Format(iHighAreaNo + 1, "#000") & "]" & vbCrLf &
                        "Title=" & sTitle & vbCrLf &
                        "Local=" & sLocal & vbCrLf &
                        "Remote=" & sRemote & vbCrLf &
                        "Active=" & IIf(bEnable, "TRUE", "FALSE").ToString & vbCrLf &
                        "Required=" & "FALSE" & vbCrLf &
                        "Layer=" & (iHighLayerNo + 1).ToString & vbCrLf

                    If WriteTextFile(sSceneryPath, strText, True) Then
                        Return 1
                    Else
                        Return -1
                    End If
                ElseIf bDelete And iDeleteEnd >= 0 Then

                    'Delete the selected entries
                    iIndex = iDeleteEnd
                    ' Compaction copies lines down to iIndex, keeping a line if it is non-empty or
                    ' if the line before it is non-empty, so each run of blank lines shrinks to
                    ' one: "A", "", "", "", "B" becomes "A", "", "B".
                    For iLinesIndex = iDeleteEnd To aLines.Count - 1
                        'Interpretation: either it is empty and the last was not, or it is not empty
                        If iLinesIndex = 0 Or
                            aLines(iLinesIndex).Trim() <> "" Or
                            aLines(iLinesIndex - 1).Trim() <> "" Then
                            aLines(iIndex) = aLines(iLinesIndex)
                            iIndex += 1
                        End If
                    Next iLinesIndex

                    'Truncate the file
                    ReDim Preserve aLines(iIndex - 1)
                    ' The file is deleted and then written again in full from the compacted lines.
                    DeleteFile(sSceneryPath)
                    If WriteTextFile(sSceneryPath, Join(aLines, vbCrLf), False) Then
                        Return 1
                    Else
                        Return -1
                    End If
                Else
                    'If searching, return search result, if requested
                    If sTitle IsNot Nothing Then
                        ' Search mode hands back the Title from the most recent match, or an empty
                        ' string when nothing matched.
                        sTitle = strTitle
                    End If
                    Return 0
                End If
            End If
        End If

        Return -1

    End Function

End Class
