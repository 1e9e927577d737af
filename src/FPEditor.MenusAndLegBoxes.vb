' Menu, context-menu and leg-entry event handlers for the flight-plan editor form. Dropdown and
' context-menu Opening handlers copy module-level option flags into the Checked and Enabled states
' just before display, and the Click handlers copy the items' states back into those flags. Leg
' text boxes set bLegEdited and call EnableLegSaveButtons unless bParsingLeg is set. Time boxes
' are checked against the period from GetRepeatFromChk. An airport box ending in "?" opens a
' pop-up list of matching airports built from listAirportList.
Option Explicit On
Option Strict On
Imports System.ComponentModel

Partial Public Class FPEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind to these controls' events.
    ''' </summary>
    Friend WithEvents lbAP As System.Windows.Forms.ListBox
    Friend WithEvents lbLegs As System.Windows.Forms.ListBox
    Friend WithEvents tbLevel As System.Windows.Forms.TextBox
    Friend WithEvents tbDepTime As System.Windows.Forms.TextBox
    Friend WithEvents tbUserETA As System.Windows.Forms.TextBox
    Friend WithEvents tbDest As System.Windows.Forms.TextBox
    Friend WithEvents tbOrig As System.Windows.Forms.TextBox
    Friend WithEvents tbTailNumber As System.Windows.Forms.TextBox
    Friend WithEvents cbAC As System.Windows.Forms.ComboBox
    Friend WithEvents lbFP As System.Windows.Forms.ListBox

    'AC Main Panel
    Private Sub OpenAircraftTextEditor()
        Dim sFile As String
        Dim nAcRefNo As Integer
        Dim p As New Process()
        Dim lstACsInFPs As New List(Of Integer)
        Dim lstMissingACs As New List(Of Integer)
        Dim lstFile As New List(Of String)

        ' The aircraft list goes through a scratch file under the startup folder's Work directory,
        ' which is rebuilt from listAC_Main on every call.
        sFile = Application.StartupPath & "\Work\Aircraft_TE.txt"
        ' The selected aircraft's RefNo is kept so the same aircraft can be reselected after the
        ' list is rebuilt from the edited file.
        nAcRefNo = GetACListItem_Selected.RefNo

        ' Each aircraft becomes one text line via ACListItemToFileLine, in list order, so the
        ' edited file can be read back by LoadFile.
        For i As Integer = 0 To listAC_Main.Count - 1
            lstFile.Add(ACListItemToFileLine(listAC_Main(i)))
        Next i
        WriteTextFile_List(sFile, lstFile)

        ' Process.Start on a .txt path opens it with the program associated with that file type;
        ' the modal MsgBox appears before WaitForExit, so the UI thread blocks only after the user
        ' dismisses it, and then until the editor process ends.
        p.EnableRaisingEvents = True
        p.StartInfo.FileName = sFile
        p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        p.Start()
        MsgBox("You must close the Notepad window before you will be able to continue to use AIFP", MsgBoxStyle.Critical)
        p.WaitForExit()
        ' If the user deleted the file, the current list is kept unchanged. Otherwise the list is
        ' cleared, reloaded from the edited text and redisplayed, and the scratch file is deleted
        ' so it never outlives one edit.
        If FileExists(sFile, False) Then
            ClearACList(listAC_Main)
            LoadFile(sFile, Nothing, listAC_Main, Nothing)
            ACListChanged(-1, True, -1)
            bNewACList = True
            My.Computer.FileSystem.DeleteFile(sFile)
        End If
        SelectACListItem_RefNo(nAcRefNo)
        p.Dispose()
        ' Each aircraft RefNo used by a flight plan is gathered, skipping values of zero or less,
        ' so that plans can be checked against the reloaded list.
        For Each fp As FPListItem In listFP_Main
            If fp.ACRefNo > 0 Then
                MakeUniqueList_Int(lstACsInFPs, fp.ACRefNo)
            End If
        Next

        ' Only the aircraft lists are passed; the airport outputs are Nothing. Any RefNos not
        ' found in listAC_Main are reported in one OutputMsg line.
        ListMissingACsAndAPs(listAC_Main, listAP_Main, lstACsInFPs, Nothing, lstMissingACs, Nothing)
        If lstMissingACs.Count > 0 Then
            OutputMsg("The following aircraft required for the flight plans are not in the Aircraft List: " & UniqueListMsg(lstMissingACs, True))
        End If
    End Sub

    Private Sub mnuAC_TextEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_TextEditor.Click
        OpenAircraftTextEditor()
    End Sub

    Private Sub mnuAC_DeleteMultiple_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_Delete.Click
        DeleteMultiACListItems(rbRefNo.Checked)
    End Sub

    Private Sub mnuAC_DeleteSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_DeleteSelected.Click
        DeleteACListItem_Selected()
    End Sub

    Private Sub mnuAC_DeleteUnused_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_DeleteUnused.Click
        DeleteAC_Unused(listAC_Main)
    End Sub

    Private Sub mnuAC_DeleteAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_Clear.Click
        If MsgBox("Please confirm all aircraft are to be deleted from the Aircraft List", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            ClearACList(listAC_Main)
            ' Resetting nHighestACRefNo along with the emptied list lets new aircraft start
            ' numbering again from the bottom.
            nHighestACRefNo = 0
        End If
    End Sub

    ''' <summary>
    ''' Save and Save As share this handler; the second argument is True only for Save As, so Save
    ''' writes straight to sCurrentACFile.
    ''' </summary>
    Private Sub mnuAC_SaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_Save.Click, mnuAC_SaveAs.Click
        SaveToFile(sCurrentACFile, sender Is mnuAC_SaveAs, Nothing, Nothing, True)
    End Sub

    Private Sub mnuAC_FindAC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_FindACInTraffic.Click
        ' Guarded so GetACListItem_Selected is only consulted when the combo box has a selection.
        If cbAC.SelectedIndex <> -1 Then
            TrafficFiles.DoTrafficFiles(2, Nothing, GetACListItem_Selected.Title)
        Else
            MsgBox("No aircraft selected.")
        End If
    End Sub

    Private Sub mnuAC_Renumber_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAC_Renumber.Click
        RenumberAircraft(cbAC.SelectedIndex, rbTitle.Checked)
    End Sub

    Private Sub mnuAirports_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAirports.DropDownOpening
        ' Runs on every DropDownOpening, so the items always show the current flags. Confirm is
        ' enabled only while listAirports_Temp holds entries.
        mnuAP_ConfirmTemp.Enabled = listAirports_Temp.Count > 0
        mnuAP_Show_Name.Checked = bShowAP_Name
        mnuAP_Show_City.Checked = bShowAP_City
        mnuAP_Show_UTCOffset.Checked = bShowAP_UTCOffset
    End Sub

    Private Sub mnuAP_Edit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_Edit.Click
        ' An empty ICAO here, a copy of the pending list in the confirm handler, and "*" for bulk
        ' update are the three ways this form calls OpenAirportEditor. Each call is followed by an
        ' airport-list refresh.
        OpenAirportEditor("")
        APListChanged(1, True, -2)
    End Sub

    Private Sub mnuAP_ConfirmTemp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_ConfirmTemp.Click
        ' The editor walks a copy: each Apply rebuilds listAirports_Temp without the airport applied.
        OpenAirportEditor(New List(Of String)(listAirports_Temp))
        APListChanged(-1, True, -2)
    End Sub

    Private Sub mnuAP_BulkUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_BulkUpdate.Click
        OpenAirportEditor("*")
        APListChanged(1, True, -2)
    End Sub

    Private Sub mnuAP_Find_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_Find.Click
        OpenGetAirportInfo(-1)
    End Sub

    Private Sub mnuAP_GetAirports_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_GetAirports.Click
        ' After collection, the airport list is reloaded first and the index lists are rebuilt
        ' from it second.
        CollectAirports.Open()
        GetAirportList()
        MakeAirportIndicesLists()
    End Sub

    Private Sub OpenTimeZoneEditor(ByVal sICAO As String)
        TimezoneEditor.Open(sICAO)
    End Sub

    Private Sub mnuAP_LocalTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_LocalTime.Click
        OpenTimeZoneEditor("")
    End Sub

    Private Sub mnuAP_Show_Name_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_Show_Name.Click
        ' Name and City labels appear in both the airport and leg lists, so both lists are
        ' redrawn; the UTC offset handler redraws only the airport list.
        bShowAP_Name = mnuAP_Show_Name.Checked
        APListChanged(0, True, -2)
        LGListChanged(0, True, -2)
    End Sub

    Private Sub mnuAP_Show_City_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_Show_City.Click
        bShowAP_City = mnuAP_Show_City.Checked
        APListChanged(0, True, -2)
        LGListChanged(0, True, -2)
    End Sub

    Private Sub mnuAP_Show_UTCOffset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAP_Show_UTCOffset.Click
        bShowAP_UTCOffset = mnuAP_Show_UTCOffset.Checked
        APListChanged(0, True, -2)
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions.DropDownOpening
        ' The caption switches between Show and Hide to match the panel's current visibility; "&"
        ' makes M the access key.
        If Main_Panel.Visible Then
            mnuOptions_ShowMainPanel.Text = "Hide &Main Panel"
        Else
            mnuOptions_ShowMainPanel.Text = "Show &Main Panel"
        End If
        ' Two flags are stored inverted: bOpenEditorOnStartup and bNoUpdateOnStartup are shown as
        ' the negation of their items. Their Click handlers invert them back the same way.
        mnuOptions_OpenMainPanel.Checked = Not bOpenEditorOnStartup
        mnuOptions_Reload.Checked = bReloadOnStartup
        mnuOptions_Tooltips.Checked = bToolTips
        mnuOptions_Updates.Checked = Not bNoUpdateOnStartup
        mnuOptions_AlwaysRenumberACs.Checked = bAlwaysRenumberACs
        mnuOptions_UseACCfgCruiseSpeed.Checked = bUseACCfgCruiseSpeed
        mnuOptions_ShowMissingACs.Checked = bShowMissingACs
        mnuOptions_AlwaysRenumberACs.Checked = bAlwaysRenumberACs
        mnuOptions_ShowMissingACs.Checked = bShowMissingACs
        mnuOptions_Backup.Checked = bBackupFiles
        mnuOptions_SuppressWarnings.Checked = bSuppressWarnings
        mnuOptions_IDNonStockAPs.Checked = bIDNonStockAPs
        mnuOptions_CompileRaw.Checked = bCompileRaw
        mnuOptions_AllDrives.Checked = bAccessAllDrives
    End Sub

    Private Sub mnuOptions_ShowMainPanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_ShowMainPanel.Click
        Main_Panel.Visible = Not Main_Panel.Visible
    End Sub

    Private Sub mnuOptions_OpenMainPanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_OpenMainPanel.Click
        bOpenEditorOnStartup = Not mnuOptions_OpenMainPanel.Checked
    End Sub

    Private Sub mnuOptions_Reload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_Reload.Click
        bReloadOnStartup = mnuOptions_Reload.Checked
    End Sub

    Private Sub mnuOptions_Tooltips_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_Tooltips.Click
        bToolTips = mnuOptions_Tooltips.Checked
        ' The tooltip component is switched at once, not only at next start.
        tt.Active = bToolTips
    End Sub

    Private Sub mnuOptions_NoBackup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_Backup.Click
        bBackupFiles = mnuOptions_Backup.Checked
    End Sub

    Private Sub mnuOptions_NoShowMissingACs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_ShowMissingACs.Click
        bShowMissingACs = mnuOptions_ShowMissingACs.Checked
    End Sub

    Private Sub mnuOptions_AlwaysRenumberACs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_AlwaysRenumberACs.Click
        bAlwaysRenumberACs = mnuOptions_AlwaysRenumberACs.Checked
        ' Keeps the main panel's checkbox in step with the menu. Turning the option on also
        ' renumbers the current aircraft immediately through RenumberAircraftFrom.
        Main_Panel.chkRenumber.Checked = bAlwaysRenumberACs
        If bAlwaysRenumberACs Then
            RenumberAircraftFrom(1, 0, False)
        End If
    End Sub

    Private Sub mnuOptions_UseACCruiseSpeed_click(sender As Object, e As EventArgs) Handles mnuOptions_UseACCfgCruiseSpeed.Click
        bUseACCfgCruiseSpeed = mnuOptions_UseACCfgCruiseSpeed.Checked
        Main_Panel.chkUseACCfgCruiseSpeed.Checked = bUseACCfgCruiseSpeed
    End Sub

    Private Sub mnuOptions_SuppressWarnings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_SuppressWarnings.Click
        bSuppressWarnings = mnuOptions_SuppressWarnings.Checked
    End Sub

    Private Sub mnuOptions_CompileRaw_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_CompileRaw.Click
        bCompileRaw = mnuOptions_CompileRaw.Checked
    End Sub

    Private Sub mnuOptions_IDNonStockAPs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_IDNonStockAPs.Click
        bIDNonStockAPs = mnuOptions_IDNonStockAPs.Checked
    End Sub

    Private Sub mnuOptions_AllDrives_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_AllDrives.Click
        bAccessAllDrives = mnuOptions_AllDrives.Checked
    End Sub

    Private Sub mnuOptions_NoUpdates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptions_Updates.Click
        bNoUpdateOnStartup = Not mnuOptions_Updates.Checked
        ' Switching update checks on also starts a check right away; switching them off does
        ' nothing else.
        If Not bNoUpdateOnStartup Then
            CheckForUpdate.Start(True)
        End If
    End Sub

    Private Sub mnuHelp_Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_Manual.Click
        Dim sFile As String
        ' The manual is opened by shell association. Any failure, such as the file not existing,
        ' is shown as its message rather than thrown.
        sFile = Application.StartupPath & "\AI Flight Planner.htm"
        Try
            System.Diagnostics.Process.Start(sFile)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuHelp_About_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_About.Click
        AboutBox.Open()
    End Sub

    Private Sub mnuHelp_CheckUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp_CheckUpdate.Click
        CheckForUpdate.Start(True)
    End Sub

    'FP List Context Menu
    Private Sub cmnuFP_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmnuFP.Opening
        Dim n As Integer

        ' Delete, text editor and timetable need at least one selected flight plan. The timetable
        ' still re-checks the selection count when clicked.
        n = lbFP.SelectedIndices.Count
        cmnuFP_Delete.Enabled = n > 0
        cmnuFP_TextEditor.Enabled = n > 0
        cmnuFP_Timetable.Enabled = n > 0
    End Sub

    Private Sub cmnuFP_TextEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuFP_TextEditor.Click
        OpenFPTextEditor()
    End Sub

    Private Sub cmnuFP_Timetable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuFP_Timetable.Click
        ' The timetable opens only when CheckMultiFPListItemsSelected does not return -1. It is
        ' given lbFP.SelectedIndex, the first selected row.
        If CheckMultiFPListItemsSelected(True) <> -1 Then
            FPTimetable.Open(lbFP.SelectedIndex)
        End If
    End Sub

    Private Sub cmnuFP_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuFP_Delete.Click
        DeleteSelectedListItem_FP()
    End Sub

    'AC List Context Menu
    Private Sub cmnuAC_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmnuAC.Opening
        Dim b As Boolean

        ' SelectACItem runs before the enable states are computed, so they reflect the selection
        ' it leaves.
        SelectACItem()
        b = cbAC.Items.Count > 0
        cmnuAC_TextEditor.Enabled = b
        cmnuAC_DeleteUnused.Enabled = b
        cmnuAC_Delete.Enabled = b
        b = cbAC.SelectedIndex <> -1
        cmnuAC_DeleteSelected.Enabled = b
        ' Modify needs both a selected aircraft and bTargetFSVerInstalled. Opening the editor with
        ' nothing preselected needs only bTargetFSVerInstalled.
        cmnuAC_Modify.Enabled = b And bTargetFSVerInstalled
        cmnuAC_AircraftEditor.Enabled = bTargetFSVerInstalled
    End Sub

    Private Sub cmnuAC_AircraftEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAC_Modify.Click, cmnuAC_AircraftEditor.Click
        Dim c As Integer
        ' Modify opens the editor on the selected combo index; the plain editor item passes -1.
        ' The list is redrawn afterwards only if bACListChanged was set.
        If sender Is cmnuAC_Modify Then
            c = cbAC.SelectedIndex
        Else
            c = -1
        End If
        AircraftEditor.Open(c, True)
        If bACListChanged Then ACListChanged(1, True, -2)
    End Sub

    Private Sub cmnuAC_DeleteSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAC_DeleteSelected.Click
        DeleteACListItem_Selected()
    End Sub

    Private Sub cmnuAC_DeleteMultiple_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAC_Delete.Click
        DeleteMultiACListItems(rbRefNo.Checked)
    End Sub

    Private Sub cmnuAC_DeleteUnused_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAC_DeleteUnused.Click
        DeleteAC_Unused(listAC_Main)
    End Sub

    Private Sub cmnuAC_TextEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAC_TextEditor.Click
        OpenAircraftTextEditor()
    End Sub

    'AP List Context Menu
    Private Sub cmnuAP_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmnuAP.Opening
        Dim b As Boolean

        SelectAPItem()
        b = lbAP.SelectedIndex <> -1
        cmnuAP_AirportEditor.Enabled = b
    End Sub

    Private Sub cmnuAP_AirportEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAP_AirportEditor.Click
        ' The list-box row is first mapped to an index in listAP_Main through
        ' GetAPListIndex_lbIndex, and that entry's ICAO is used. cmnuAP_Opening disables this item
        ' when no row is selected.
        OpenAirportEditor(GetAPListItem_Index(listAP_Main, GetAPListIndex_lbIndex(lbAP.SelectedIndex)).ICAO)
    End Sub

    Private Sub cmnuAP_TimeOffset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAP_TimeOffset.Click
        OpenTimeZoneEditor(GetAPListItem_Index(listAP_Main, GetAPListIndex_lbIndex(lbAP.SelectedIndex)).ICAO)
    End Sub

    Private Sub cmnuAP_AirportTree_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuAP_AirportTree.Click
        Dim n As Integer

        ' The airport tree opens at a specific airport only when exactly one row is selected;
        ' otherwise -1 is passed.
        If lbAP.SelectedIndices.Count = 1 Then
            n = GetAirportIndex_ICAO(GetAPListItem_Index(listAP_Main, GetAPListIndex_lbIndex(lbAP.SelectedIndex)).ICAO)
        Else
            n = -1
        End If
        OpenGetAirportInfo(n)
    End Sub

    ''' <summary>
    ''' Despite its name, this handles DoubleClick on the pop-up list built by
    ''' tbAirport_TextChanged.
    ''' </summary>
    Private Sub lbCity_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbCity.DoubleClick
        Dim sBase As TextBox
        If lbCity.SelectedItem Is Nothing Then Exit Sub
        lbCity.Visible = False
        ' The pop-up belongs to whichever box still ends in "?". The origin box is checked first,
        ' and the destination box is the fallback.
        If tbOrig.Text.EndsWith("?") Then
            sBase = tbOrig
        Else
            sBase = tbDest
        End If
        ' Padding with four spaces keeps Substring(0, 4) valid for short rows. A row starting
        ' "EGLL/LHR - ..." yields "EGLL", and a row "AB" yields "AB". Setting Text fires
        ' tbAirport_TextChanged again, which now sees no "?" and marks the leg edited.
        sBase.Text = ((lbCity.SelectedItem.ToString & "    ").Substring(0, 4)).Trim()
        ' Moving focus out to tbDepTime and back makes the airport box lose focus once, so its
        ' focus-loss handling runs before it regains focus.
        sBase.Focus()
        tbDepTime.Focus()
        sBase.Focus()
    End Sub

    Private Sub tbTailNumber_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbTailNumber.TextChanged
        BaseDataChanged()
    End Sub

    Private Sub tbTailNumber_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbTailNumber.LostFocus
        Dim s As String
        s = tbTailNumber.Text.Trim
        ' A non-empty string from ValidateACReg is treated as an error message and focus is sent
        ' back. bUserRegNo is still set from the box being non-blank, even after a failed check.
        If s <> "" Then
            s = ValidateACReg(s)
            If s <> "" Then
                MsgBox(s)
                tbTailNumber.Focus()
            End If
        End If
        bUserRegNo = tbTailNumber.Text.Trim <> ""
    End Sub

    Private Sub tbLevel_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbLevel.TextChanged
        BaseDataChanged()
    End Sub

    Private Sub tbLevel_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbLevel.LostFocus
        Dim s As String
        s = tbLevel.Text
        If s <> "" Then
            ' The text goes through MakeInt, with "Activity Level" as its label, before
            ' ValidateLevel. A non-empty result is shown and focus returns. BaseDataChanged runs
            ' whether or not validation passed.
            s = ValidateLevel(MakeInt(s, "Activity Level"))
            If s <> "" Then
                MsgBox(s)
                tbLevel.Focus()
            End If
        End If
        BaseDataChanged()
    End Sub

    Private Sub chkRepeat_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles rbWeek.CheckedChanged, rb24Hr.CheckedChanged, rb12Hr.CheckedChanged, rb8Hr.CheckedChanged, rb6Hr.CheckedChanged, rb4Hr.CheckedChanged, rb2Hr.CheckedChanged, rb1Hr.CheckedChanged
        ' CheckedChanged fires for both the button being unchecked and the one being checked. Only
        ' the newly checked one updates nNormalizeLGListDepTimes.
        If CType(sender, RadioButton).Checked Then
            nNormalizeLGListDepTimes = GetRepeatFromChk()
        End If
    End Sub

    Private Sub chkDOW_TNG_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTNG.CheckedChanged
        ' With consolidation on, ticking TNG fills the origin from GetOrigAP for the selected leg.
        ' An empty result leaves the box as it was.
        If CType(sender, CheckBox).Checked And chkConsolidate.Checked Then
            Dim s As String
            s = GetOrigAP(lbLegs.SelectedIndex)
            If s <> "" Then tbOrig.Text = s
        End If
    End Sub

    Private Sub chkDOW_TNG_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chkTNG.Click, chkSun.Click, chkMon.Click, chkTue.Click, chkWed.Click, chkThu.Click, chkFri.Click, chkSat.Click
        bLegEdited = True
        EnableLegSaveButtons()
    End Sub

    Private Sub rbFPType_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rbVFR.MouseClick, rbIFR.MouseClick
        BaseDataChanged()
    End Sub

    ''' <summary>
    ''' Bound to MouseClick, not CheckedChanged, so it runs only for user clicks. Setting
    ''' rbWeek.Checked in code below does not re-enter it.
    ''' </summary>
    Private Sub rbRepeat_CheckedChanged(sender As Object, e As MouseEventArgs) Handles rbWeek.MouseClick, rb24Hr.MouseClick, rb12Hr.MouseClick, rb8Hr.MouseClick, rb6Hr.MouseClick, rb4Hr.MouseClick, rb2Hr.MouseClick, rb1Hr.MouseClick
        Dim sMsg As String
        Dim s As String
        Dim n As Integer
        Dim bCancelled As Boolean

        If CType(sender, RadioButton).Checked Then
            bCancelled = False
            ' Leaving a weekly plan that already has legs asks for confirmation. Cancel puts the
            ' check back on rbWeek and skips every later step.
            If Not (sender Is rbWeek) AndAlso bCurrentFPWeekRepeat AndAlso listLG_Main.Count > 0 AndAlso MsgBox("You are currently editing a weekly flight plan.  If you select daily or a sub-daily repeat period, you will lose your DoW selections.  Continue?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                rbWeek.Checked = True
                bCancelled = True
            ElseIf sender Is rbWeek Then
                ' Going from a non-weekly period to weekly resets the day-of-week boxes and
                ' restores chkConsolidate from bConsolidate. Clicking week when already weekly
                ' leaves them alone.
                If Not bCurrentFPWeekRepeat Then
                    ChkDOWFromDay(False, -1)
                    chkConsolidate.Checked = bConsolidate
                End If
            Else
                ChkDOWFromDay(sender Is rb24Hr, -1)
                n = GetRepeatFromChk()
                ' For a daily or shorter period, each time (ignoring its day suffix) must be below
                ' the period value. For example, a departure value of 300 against a period value
                ' of 240 is rejected, and the leg is left unchanged.
                If RepeatTimePart(tbDepTime.Text, n) >= n Or RepeatTimePart(tbUserETA.Text, n) >= n Then
                    sMsg = "Arrival and/or departure times are not valid for this repeat period."
                    MsgBox(sMsg)
                    bCancelled = True
                Else
                    s = GetOrigAP(lbLegs.SelectedIndex)
                    If s <> "" Then tbOrig.Text = s
                End If
            End If
            ' On success the weekly flag is recorded, the display list is rebuilt if legs exist
            ' and redrawn, and currentLG is re-fetched from the rebuilt list because the old
            ' display entry may no longer match.
            If Not bCancelled Then
                bCurrentFPWeekRepeat = CType(sender, RadioButton) Is rbWeek
                BaseDataChanged()
                If listLG_Main.Count > 0 Then MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, chkConsolidate.Checked)
                LGListChanged(0, True, -2)
                If lbLegs.SelectedIndex <> -1 Then currentLG = GetLGListItem_DpyCtrl(lbLegs.SelectedIndex)
                bLegEdited = True
                EnableLegSaveButtons()
            End If
        End If
    End Sub

    Private Function RepeatTimePart(ByVal s As String, ByVal nRepeat As Integer) As Integer
        Dim x As Integer
        s = s.Trim
        ' A blank box counts as 0, so it always passes the period check.
        If s = "" Then Return 0
        ' Only the time before any "+" or "-" day suffix is compared with the period.
        x = s.IndexOf("+")
        If x < 0 Then x = s.IndexOf("-")
        ' The text is cut only when the sign is past position 0, so a leading "-" stays part of
        ' the time. "23:00+1" is reduced to "23:00".
        If x > 0 Then s = s.Substring(0, x)
        Return TimeValue(s, nRepeat)
    End Function

    Private Sub tbLeg_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbFN.TextChanged, tbDepTime.TextChanged, tbUserETA.TextChanged, tbAlt.TextChanged
        ' bParsingLeg is set while the boxes are filled in code, so loading a leg does not count
        ' as an edit.
        If Not bParsingLeg Then
            bLegEdited = True
            EnableLegSaveButtons()
        End If
    End Sub

    Private Sub tbDepTime_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbDepTime.LostFocus
        Dim s As String
        Dim nDep As Integer
        Dim nRepeat As Integer

        s = tbDepTime.Text
        If bParsingLeg Then Exit Sub
        ' Only user edits (Modified) are checked. ValidateUserEnteredTime returns the normalized
        ' text, which is written back, or an empty string, in which case focus returns. A value
        ' above the period is refused; otherwise distance and ETA are recalculated.
        If tbDepTime.Modified Then
            s = ValidateUserEnteredTime(s, False)
            If s <> "" Then
                tbDepTime.Text = s
                nRepeat = GetRepeatFromChk()
                nDep = TimeValue(s, nRepeat)
                If nDep > nRepeat Then
                    MsgBox("Departure time is invalid for the current repeat period")
                    tbDepTime.Focus()
                Else
                    GetLegDistanceAndETA(True)
                End If
            Else
                tbDepTime.Focus()
            End If
        End If
    End Sub

    Private Sub tbUserETA_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbUserETA.LostFocus
        Dim s As String
        Dim n, x, y, nUT, nRepeat As Integer
        Dim bError As Boolean

        s = tbUserETA.Text.Trim
        If s <> "" AndAlso tbUserETA.Modified Then
            s = ValidateUserEnteredTime(s, True)
            If s <> "" Then
                ' The whole check is skipped while tbETA, the computed arrival, is empty.
                If tbETA.Text <> "" Then
                    bError = False
                    nRepeat = GetRepeatFromChk()
                    ' nUT is the period when the period is a day or shorter, otherwise one day; an
                    ' ETA value above it must carry a day suffix.
                    If nRepeat <= MINUTES_PER_DAY Then
                        nUT = nRepeat
                    Else
                        nUT = MINUTES_PER_DAY
                    End If
                    n = TimeValue(s, nRepeat)
                    If n > nUT Then
                        x = s.IndexOf("+")
                        If x < 0 Then x = s.IndexOf("-")
                        y = TimeValue(s.Substring(0, x), nRepeat)
                        ' The part before the suffix may not exceed the period. For daily or
                        ' shorter periods, any suffix other than a trailing "+1" is refused.
                        If y > nRepeat OrElse (nRepeat <= MINUTES_PER_DAY AndAlso x > 0 AndAlso Not tbUserETA.Text.Trim.EndsWith("+1")) Then
                            MsgBox("ETA is invalid for the current repeat period")
                            tbUserETA.Focus()
                            bError = True
                        End If
                    ElseIf n < TimeValue(tbDepTime.Text, nRepeat) AndAlso tbUserETA.Text.IndexOf("-") < 0 Then
                        s &= "+1"
                    End If
                    tbUserETA.Text = s
                    If Not bError Then
                        ' With the ETA accepted, it is compared with the computed tbETA through
                        ' CheckTime2Later. A True result only warns; the entered time is kept.
                        If CheckTime2Later(TimeValue(tbUserETA.Text, nRepeat), TimeValue(tbETA.Text, nRepeat), nRepeat, False, True) Then
                            MsgBox("WARNING: Entered arrival time may not be realizable at the cruising speed of the selected aircraft.")
                        End If
                    End If
                End If
            Else
                tbUserETA.Focus()
            End If
        End If
    End Sub

    Private Sub tbAirport_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbOrig.TextChanged, tbDest.TextChanged
        Dim s, sDest, sState, sICAO, sLine As String
        Dim lst() As String
        Dim n, x As Integer
        Dim g As Graphics
        Dim z As System.Drawing.Size
        Dim pnt As Drawing.Point
        Dim b, bCitySearch As Boolean

        Dim t As TextBox

        z = New System.Drawing.Size
        pnt = New System.Drawing.Point
        t = CType(sender, TextBox)
        sDest = t.Text.Trim
        If Not bParsingLeg Then
            ' A lone "?" opens the airport picker. sLastICAOSelected is cleared first, so closing
            ' the picker without a choice leaves the box empty.
            If sDest = "?" Then
                sLastICAOSelected = ""
                OpenGetAirportInfo(-1)
                t.Text = sLastICAOSelected
            ElseIf sDest.EndsWith("?") Then
                g = Me.CreateGraphics
                z.Width = 100
                z.Height = 200
                pnt.X = t.Location.X
                pnt.Y = (t.Location.Y + 30)
                ' The trailing "?" is removed. If a ">" is present, it is removed and the text
                ' switches from a prefix search on fields 9 and 10 to a substring search over
                ' fields 2 and 3. For example, ">PARIS?" searches for "PARIS".
                sDest = sDest.Substring(0, sDest.Length - 1).ToUpper
                x = sDest.IndexOf(">")
                bCitySearch = x = -1
                If Not bCitySearch Then
                    sDest = sDest.Substring(0, x) & (sDest & " ").Substring(x + 1).Trim
                End If
                lbCity.Items.Clear()
                ' Each listAirportList line is split on "|" and must have at least 11 fields.
                ' "EG?" matches rows whose field 9 or 10 starts with "EG", ignoring case.
                For Each sLine In listAirportList
                    lst = Split(sLine, "|")
                    If bCitySearch Then
                        b = lst(9).StartsWith(sDest, StringComparison.OrdinalIgnoreCase) OrElse lst(10).StartsWith(sDest, StringComparison.OrdinalIgnoreCase)
                    Else
                        b = (lst(2) & "|" & lst(3)).IndexOf(sDest, StringComparison.OrdinalIgnoreCase) >= 0
                    End If
                    If b Then
                        sState = lst(1).Trim
                        ' A state field of "-" is left out of the row text, so no empty ", "
                        ' segment appears.
                        If sState <> "-" Then
                            sState &= ", "
                        Else
                            sState = ""
                        End If
                        sICAO = lst(10)
                        If sICAO <> "" Then sICAO = "/" & sICAO
                        s = lst(9) & sICAO & " - " & lst(3).Trim & " (" & lst(2).Trim & ", " & sState & lst(0) & ")"
                        lbCity.Items.Add(s)
                        ' The pop-up widens to the longest row. It starts at 100 wide and is
                        ' capped at 950, and is shifted left so its right edge stays at or before
                        ' 1000. Height is fixed at 200, and it sits 30 below the box.
                        n = CInt(g.MeasureString(s, lbCity.Font).Width)
                        If n > z.Width Then
                            If n > 950 Then n = 950
                            z.Width = n
                            If pnt.X + n > 1000 Then
                                pnt.X = 1000 - n
                            End If
                        End If
                    End If
                Next
                ' An empty result shows a message and leaves the pop-up hidden; the box keeps its
                ' "?" text.
                If lbCity.Items.Count > 0 Then
                    lbCity.Size = z
                    lbCity.Location = pnt
                    lbCity.Visible = True
                Else
                    MsgBox("No airports meeting this criteria.")
                End If
                bLegEdited = True
                g.Dispose()
                ' The search path leaves here after disposing the Graphics, so
                ' EnableLegSaveButtons is not called until an airport is actually chosen.
                Exit Sub
            Else
                bLegEdited = True
            End If
            EnableLegSaveButtons()
        End If
    End Sub

End Class
