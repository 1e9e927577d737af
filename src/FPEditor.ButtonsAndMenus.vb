#Region "Imports"
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
#End Region

Partial Public Class FPEditor
    Inherits Form

#Region "Radio/Check buttons"

#Region "FSX/Title/Ref No."
    Private Sub chkFSX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFSX.Click
        ' This mirrors the choice on Main_Panel so both sets of radio buttons agree.
        Main_Panel.rbFSX.Checked = True
    End Sub 'chkFSX_Click

    Private Sub rbRefNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRefNo.Click
        Main_Panel.rbRefNo.Checked = True
    End Sub 'rbRefNo_Click

    Private Sub rbTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTitle.Click
        Main_Panel.rbTitle.Checked = True
    End Sub 'rbTitle_Click
#End Region

    Private Sub chkUseIATA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseIATA.CheckedChanged
        ' The refresh runs only when the stored flag and the checkbox disagree, so code that sets
        ' bUseIATA before changing the checkbox does not cause a second RefreshAll.
        If bUseIATA Xor chkUseIATA.Checked Then
            bUseIATA = chkUseIATA.Checked
            RefreshAll()
        End If

        ' This check runs on every change, but the warning appears only while IATA codes are in
        ' use and plans are loaded.
        If lbFP.Items.Count > 0 AndAlso bUseIATA AndAlso UnknownIATAInAPList(listAP_Main) Then
            MsgBox("One or more flight plans in the Flight Plan List refer to airports that do not have IATA codes.")
        End If
    End Sub 'chkUseIATA_CheckedChanged

#End Region 'Radio/Check buttons

#Region "Left panel functions"

#Region "Leg List"

#Region "Buttons"

#Region "Save"
    Private Sub btnLegSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegSave.Click
        Dim nIndex_LegEdit As Integer

        ' SelectedIndex is -1 when no leg is selected; with several selected, it is the first one.
        nIndex_LegEdit = lbLegs.SelectedIndex
        If nIndex_LegEdit <> -1 Then
            SaveLeg(nIndex_LegEdit, False)
        Else
            MsgBox("Unable to locate the leg currently being edited in the Leg List.")
        End If

    End Sub 'btnLegSave_Click

    Private Sub btnUpdateSelectedLegs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateSelectedLegs.Click
        ' Index -1 makes SaveLeg apply the edit boxes to the selected legs rather than to one leg.
        SaveLeg(-1, False)
    End Sub 'btnUpdateSelectedLegs_Click

#End Region 'Save

#Region "Add and Insert"

    Private Sub btnLegNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegInsert.Click, btnLegAdd.Click, btnFPNew.Click
        Dim Index_Selected As Integer

        If OKforNewLeg() Then
            If sender Is btnFPNew Then
                ' A new plan is not started if the current changes cannot be saved.
                If SaveCurrentChanges(False, True) = False Then Exit Sub
                ClearBaseData()

                ' Check if there are any aircraft in the Aircraft List.
                ' (This can only happen as the result of a Collect Aircraft operation from the
                ' NANew_Aircraft command in a .aip file.)
                If cbAC.Items.Count = 0 Then
                    MsgBox("There are no aircraft in the Aircraft List.")
                    Exit Sub

                ElseIf cbAC.SelectedIndex = -1 Then
                    If cbAC.Items.Count = 1 Then
                        ' If there is only one aircraft in the new Aircraft List,
                        ' it is automatically assigned to the Cbo_Aircraft control.
                        cbAC.SelectedIndex = 0
                    Else
                        ' If there is more than one aircraft in the new Aircraft List, Cbo_Aircraft
                        ' prompts the user to make the selection. If it is not made, or an "(Unknown)"
                        ' item is selected from the list, another prompt is triggered in
                        ' SaveLeg when the user makes to save the new leg.
                        SetListTextBoxText_AC("Select Aircraft")
                    End If
                End If
            End If

            ' Select all legs in the Leg List to ensure proper formatting:
            MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, chkConsolidate.Checked)
            ' Multi-select is switched off while the new empty item is inserted and selected, and
            ' it is restored below. No exit path lies between the two.
            lbLegs.SelectionMode = SelectionMode.One

            ' The new item goes in front of the selected leg for Insert. For Add, or when no leg
            ' is selected, it is appended, and Index_Selected points to the new empty item either
            ' way.
            If sender Is btnLegInsert And lbLegs.SelectedIndex >= 0 Then
                listLG_DpyCtrl.Insert(lbLegs.SelectedIndex, New LGListItem)
                Index_Selected = lbLegs.SelectedIndex
            Else
                listLG_DpyCtrl.Add(New LGListItem)
                Index_Selected = listLG_DpyCtrl.Count - 1
            End If

            LGListChanged(0, True, Index_Selected)

            ' Populate the control boxes:

            ParseLeg()

            ' Use LegOrFPListChanged to overwrite the fields in the Aircraft and 
            ' Airport List text boxes, and then set the cursor to the first control 
            ' on the panel for data entry. Do not refresh the Aircraft List or 
            ' try to scroll the selected items into view:
            If sender Is btnFPNew Then
                LGListChanged(-1, True, 0)
            Else
                LGListChanged(1, False, -2)
            End If

            lbLegs.SelectionMode = SelectionMode.MultiExtended
            ' A new plan, or a plan whose only leg is the new one, starts entry at tbLevel.
            ' Further legs start at tbFN.
            If sender Is btnFPNew Or listLG_Main.Count = 1 Then
                tbLevel.Focus()
            Else
                tbFN.Focus()
            End If

        End If 'OKforNewLeg()

    End Sub 'btnLegNew_Click

#End Region 'Add and Insert

#Region "Delete"

    Private Sub btnLegDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegDelete.Click
        ' Days of the week use indexes 0 to 6; 6 is the last of the seven.
        Const MaxDOWIndex As Integer = 6

        Dim LG As New ListLG.LGListItem
        Dim SL, SL_First As Integer
        Dim DOWIndex As Integer
        Dim SelectedIndexCollection As ListBox.SelectedIndexCollection
        Dim SL_IndexSelected As Integer
        Dim sMsg As String
        Dim SL_Last_Before_Update As Integer

        ' Create a list of indexes for the DOWs to be removed:
        ' Declare list at function level in case needed for subsequent processing:
        Dim listIntegers_DOW As New List(Of Integer)

        ' Check if any items are selected in the Leg List:
        SelectedIndexCollection = lbLegs.SelectedIndices
        sMsg = "the selected leg is"
        If SelectedIndexCollection.Count > 0 Then
            ' At least one leg is chosen for deletion.

            ' Save the index for the first selected leg:
            SL_First = SelectedIndexCollection(0)

            ' Be sure the user wants to delete the legs:
            ' Set message based on whether multiple legs are to be deleted:
            If SelectedIndexCollection.Count > 1 Then sMsg = "all selected legs are"
            If MsgBox("Please confirm that " & sMsg & " be deleted.",
             MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub

            ' Store the index for each of the selected Leg List items in the
            ' listIntegers_DOW list. This list will be used to delete the legs
            ' and to update the DOW items in the Flight Plan Lists:
            For SL = 0 To SelectedIndexCollection.Count - 1
                ' The display list and lbLegs share indexes, so a selected row maps straight to
                ' its LGListItem.
                LG = listLG_DpyCtrl.Item(SelectedIndexCollection(SL))
                ' For each selected leg, create a List of Main File indexes for the entire 
                ' flight plan leg, but only for those associated with the DOW 
                ' checkbox(es) that are checked.

                ' Step up to each day of the week checkbox. The code uses
                ' indexes rather than DOW values in Daynote() or ListBox.Items() collection
                ' so that the various "GetDOW" functions do not need to be called.
                ' Therefore, the DOWIndex values are the same day indexes used throughout the code:
                For DOWIndex = 0 To MaxDOWIndex

                    ' Is the DOW checkbox for that day checked?
                    If LG.Index_DOW(DOWIndex) >= 0 Then
                        ' This is where the legs will be deleted from the Main File
                        ' AND from the control array. Add the DOW Index to a list of 
                        ' such values for subsequent deletion of legs:
                        listIntegers_DOW.Add(LG.Index_DOW(DOWIndex))
                    End If
                Next DOWIndex

            Next SL

            ' Make sure that some DOW legs were found:
            If listIntegers_DOW.Count > 0 Then
                ' Delete the legs from the Main and Display Control versions of the list:

                ' First, sort the list in ascending order:
                listIntegers_DOW.Sort()
                SL_Last_Before_Update = listIntegers_DOW.Count - 1

                ' Next, being the deletions from the bottom of the list in 
                ' order to keep preceding list index values from changing
                ' as the List item are deleted:
                For DOWIndex = listIntegers_DOW.Count - 1 To 0 Step -1
                    If DOWIndex = SL_Last_Before_Update Then ClearLegData()
                    ' Indexes are removed from highest to lowest after the sort, so each removal
                    ' leaves the lower indexes still pointing to the same legs.
                    ClearLegListItem(listIntegers_DOW(DOWIndex))
                Next DOWIndex

            End If 'listIntegers_DOW.Count > 0

            ' Refresh the Control array using the data in Main:
            MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, chkConsolidate.Checked)

            ' Select the Leg List item just above the last one deleted
            ' so that it is displayed:

            ' If SL_Selected is greater than the count in the Control array, its value
            ' must be reduced, otherwise the following call to LegOrFPListChanged
            ' will throw an exception. The computed SL_Selected value might be 
            ' unnecessary if the items all have already been deleted, because then the value
            ' will be zero and the call will do no harm:

            If SelectedIndexCollection.Count > 1 Then

                ' Since multiple legs were deleted and the first one might not have been
                ' the first member of the Control array, the display MUST scroll
                ' to the top of the array:
                SL_IndexSelected = 0

            Else
                ' Only one leg was deleted. This means either that the leg is not
                ' part of a DOW sequence, it is the first in the sequence, or it is
                ' a single DOW in a sequence. Hence, the display can scroll
                ' to the first selected leg:
                SL_IndexSelected = Math.Min(SelectedIndexCollection(0), listLG_DpyCtrl.Count - 1)

            End If

            ' This is the same refresh, ParseLeg, refresh sequence used after adding a leg; it
            ' reloads the edit boxes from the leg that is now selected.
            LGListChanged(1, True, SL_IndexSelected)

            ParseLeg()

            LGListChanged(1, False, -2)

        Else 'No items selected
            MsgBox("No item is selected in the Leg List.")
        End If 'Items are selected

    End Sub 'btnLegDelete_Click
#End Region 'Delete

#End Region 'Buttons

    Private Sub chkConsolidate_Checked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConsolidate.MouseClick
        If SaveCurrentChanges(False, False) = True Then
            bConsolidate = chkConsolidate.Checked
            MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, bConsolidate)

            ' Refresh the Leg List and display the first Leg List item:
            LGListChanged(0, True, 0)

            'Fill up the Leg Edit box with the
            'data for that leg:
            ParseLeg()
            EnableConsControls()
        Else
            ' MouseClick fires after the checkbox has already toggled, so a refused save flips it
            ' back to keep it in step with bConsolidate and the current display.
            chkConsolidate.Checked = Not chkConsolidate.Checked
        End If

    End Sub 'chkConsolidate_Checked
#End Region 'Leg List

#Region "Flight Plan List"

    Private Sub OpenFPListItem()
        ' Opens the Flight Plan List item shown in lbFP
        ' Assumes error checking has been done already

        ' Save the changes in the FP being left, if any:
        If SaveCurrentChanges(False, True) = False Then Exit Sub
        ' currentFP is cleared so GetCurrentFP loads the newly selected plan instead of keeping
        ' the one just left.
        currentFP = Nothing
        GetCurrentFP()

    End Sub 'OpenFPListItem

    Public Sub OpenFPTextEditor()
        ' Used to open the text editor for the selected
        ' Flight Plan List item
        Dim FPDataItem_Selected_OrigCopy, FPDataItem_Selected_Changes As ListFP.FPListItem
        Dim IsCurrentFP_Selected_OrigCopy, IsCurrentFP_Selected_Changes As Boolean

        ' A result of -1 means the selection cannot be opened in the single-plan text editor.
        If CheckMultiFPListItemsSelected(True) = -1 Then Exit Sub

        IsCurrentFP_Selected_OrigCopy = False
        IsCurrentFP_Selected_Changes = False

        ' This snapshot is taken before the editor opens so its edits can be compared afterward.
        FPDataItem_Selected_OrigCopy = listFP_Main(lbFP.SelectedIndex)

        FPTextEditor.Open(lbFP.SelectedIndex)
        ' This records whether the plan being edited is the one currently loaded in the Leg List;
        ' only then does a change need currentFP reset.
        IsCurrentFP_Selected_OrigCopy = ListFP.Match_FP(FPDataItem_Selected_OrigCopy, currentFP)
        ' Processing changes to the Flight Plan List
        FPDataItem_Selected_Changes = listFP_Main(lbFP.SelectedIndex)
        IsCurrentFP_Selected_Changes = ListFP.Match_FP(FPDataItem_Selected_Changes, FPDataItem_Selected_OrigCopy)
        listFP_Main(lbFP.SelectedIndex) = FPDataItem_Selected_Changes

        ' Reset the current FP if one of the FPs has changed:
        If IsCurrentFP_Selected_OrigCopy And Not IsCurrentFP_Selected_Changes Then currentFP = Nothing
    End Sub 'OpenFPTextEditor

#Region "Buttons"

#Region "Update Flight Plan List"
    Private Sub btnFPSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFPAdd.Click, btnFPInsert.Click, btnFPSave.Click
        ' Very similar to SaveLeg
        Dim fpli As ListFP.FPListItem
        Dim FPAction As Integer

        ' SaveFP action codes: 1 inserts after the plan being edited, 0 replaces it, and -1
        ' appends to the end.
        If sender Is btnFPInsert Then
            ' Insert the Flight Plan List item after the Flight Plan List item being edited:
            FPAction = 1

        ElseIf sender Is btnFPSave Then
            ' Replace the Flight Plan List item in the Flight Plan List:
            FPAction = 0

        Else
            ' Add the Flight Plan List item to the end of the Flight Plan List:
            FPAction = -1

        End If

        fpli = FormatFPforSave(True)
        ' The Leg List is rebuilt only when SaveFP accepts the plan; a rejected save leaves the
        ' editor as it was.
        If SaveFP(fpli, FPAction) Then
            MoveFPtoLegList()
        End If

    End Sub 'btnFPSave_Click

#End Region 'Update Flight List

#End Region 'Buttons

#Region "Check/Radio Boxes"
    Private Sub mnuFP_TextEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_TextEditor.Click
        OpenFPTextEditor()
    End Sub 'mnuFP_TextEditor_Click

#End Region 'Check/Radio Boxes

#End Region 'Flight Plan List

#End Region 'Left panel

#Region "File menu"

#Region "Open/Save"
#Region "Open"
    Private Sub mnuFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening
        Dim bFPsPresent As Boolean

        ' bFPsPresent is narrowed further below for the Compile items.
        bFPsPresent = (lbFP.Items.Count > 0)

        ' Save is offered only when plans exist, there are changes or a newly loaded Aircraft
        ' List, a current plan file is known, and the last file loaded was a .txt file. Plans
        ' loaded from any other file type have to use Save As.
        mnuFile_Save.Enabled = bFPsPresent AndAlso (Not CheckForChanges("") Or bNewACList) AndAlso
         sCurrentFPFile <> "" AndAlso sLastFileLoaded.EndsWith(".txt",
         StringComparison.OrdinalIgnoreCase)

        mnuFile_Merge.Enabled = bFPsPresent
        mnuFile_SaveAs.Enabled = bFPsPresent

        ' Reload needs the last loaded file to still exist on disk.
        mnuFile_Reload.Enabled = (sLastFileLoaded <> "" AndAlso FileExists(sLastFileLoaded, False))

        ' Compiling also needs the Airport List, so the plans flag is narrowed here.
        bFPsPresent = bFPsPresent AndAlso lbAP.Items.Count > 0
        mnuFile_Compile.Enabled = bFPsPresent
        mnuFile_CompileAgain.Enabled = bFPsPresent AndAlso sLastCompilePath <> ""

        ' When exactly one airport is selected, its entry is copied into the Check Visit box so
        ' the menu command can use it.
        If lbAP.SelectedIndices.Count = 1 Then tbCheckVisit.Text = GetAPDes_Index(listAP_Main, lbAP.SelectedIndex)
    End Sub 'mnuFile_Click

    Private Sub mnuFile_Open_Text_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Open_Text.Click
        If CheckForChanges("Load file") Then
            LoadMainFile(GetFileToOpen(sLastTextFile_Dir, False, "Flightplans", "**", "Select Flight Plan File"))
            ' The directory is recorded after the load so that Merge opens its file dialog there.
            sLastFileLoaded_Dir = sLastTextFile_Dir
        End If
    End Sub 'mnuFile_Open_Text_Click

    Private Sub mnuFile_Open_Traffic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Open_Traffic.Click
        If CheckForChanges("Load file") Then
            LoadMainFile(GetFileToOpen(sLastTrafficFile_Dir, False, "Traffic", "bgl", "Select Traffic File"))
            sLastFileLoaded_Dir = sLastTrafficFile_Dir
        End If
    End Sub 'mnuFile_Open_Traffic_Click

    Private Sub mnuFile_Reload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Reload.Click
        If CheckForChanges("Reload file") Then ReloadLastFile(listFP_Main, listAC_Main, listAP_Main, True)
    End Sub 'mnuFile_Reload_Click

    Private Sub mnuFile_Merge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Merge.Click
        ' No call to CheckForChanges becaue Merge is to be allowed when changes are present
        LoadFile(GetFileToOpen(sLastFileLoaded_Dir, False, "", "**", "Select File to Merge"), _
         listFP_Main, listAC_Main, listAP_Main)
    End Sub 'mnuFile_Merge_Click

    Private Sub mnuFile_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Save.Click, mnuFile_SaveAs.Click

        If ValidateListsForSave(listFP_Main, listAC_Main, listAP_Main, Nothing, Nothing, -1) Then
            ' This one handler serves both Save and Save As; the flag tells SaveToFile which one
            ' was chosen.
            SaveToFile(sCurrentFPFile, CBool(sender Is mnuFile_SaveAs), Nothing, Nothing, False)
        End If

    End Sub 'mnuFile_Save_Click
#End Region 'Open
#End Region 'Open/Save

#Region "Compile File"

    Private Sub mnuFile_Compile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Compile.Click
        CompileDialog.Open("", True, True, True, "")
    End Sub 'mnuFile_Compile_Click

    Private Sub mnuFile_CompileAgain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_CompileAgain.Click
        ' Compile Again reuses the last compile path, while the first compile starts from an empty
        ' path.
        CompileDialog.Open(sLastCompilePath, True, False, False, "")
    End Sub 'mnuFile_CompileAgain_Click

#End Region 'Compile File

#Region "Traffic"

    Private Sub mnuFile_Traffic_Convert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_Convert.Click
        TrafficFiles.DoTrafficFiles(1, Nothing, Nothing)
    End Sub 'mnuFile_Traffic_Convert_Click

    Private Sub mnuFile_Traffic_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_Validate.Click
        TrafficFiles.DoTrafficFiles(8, Nothing, Nothing)
    End Sub 'mnuFile_Traffic_Validate_Click

    Private Sub mnuFile_Traffic_Find_FS9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_FindFS9.Click
        TrafficFiles.DoTrafficFiles(3, Nothing, Nothing)
    End Sub 'mnuFile_Traffic_Find_FS9_Click

    Private Sub mnuFile_Traffic_Restore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_Restore.Click
        TrafficFiles.DoTrafficFiles(6, Nothing, Nothing)
    End Sub 'mnuFile_Traffic_Restore_Click

    Private Sub mnuFile_CheckVisit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_CheckVisit.Click
        CheckVisit(tbCheckVisit.Text)
    End Sub 'mnuFile_CheckVisit_Click

    Private Sub mnuFile_UsedACs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Traffic_IsACUsed.Click, mnuFile_Traffic_WhereACUsed.Click, mnuFile_Traffic_MissingACs.Click, mnuFile_Traffic_UnusedACs.Click
        Dim nFunction As Integer

        ' Each menu item maps to a fixed function code for HandleTrafficFileFunctions; the Else
        ' branch covers mnuFile_Traffic_UnusedACs (9).
        If sender Is mnuFile_Traffic_IsACUsed Then
            nFunction = 4
        ElseIf sender Is mnuFile_Traffic_WhereACUsed Then
            nFunction = 7
        ElseIf sender Is mnuFile_Traffic_MissingACs Then
            nFunction = 5
        Else
            nFunction = 9
        End If

        HandleTrafficFileFunctions(nFunction)
    End Sub 'mnuFile_UsedACs_Click

#End Region 'Traffic

    Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        Me.Close()
    End Sub 'mnuFile_Exit_Click

#End Region 'File menu

#Region "Flight Plan menu"
    Private Sub mnuFP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFP.DropDownOpening
        Dim bListPopulated As Boolean


        ' Determine whether a FP is currently in the FP List:
        bListPopulated = lbFP.Items.Count > 0

        ' A FP can be added if the FP List, the AP List or the Aircraft List is populated:
        mnuFP_New.Enabled = bListPopulated Or lbAP.Items.Count > 0 Or cbAC.Items.Count > 0
        mnuFP_Clear.Enabled = bListPopulated

        ' The Flight plans can be converted only if they are not already FSX airports:
        mnuFP_Convert.Enabled = bListPopulated And Not bFSX_Airports

        mnuFP_Validate.Enabled = bListPopulated

        ' Enable the adjustment menu selections if there are FPs in the list:
        mnuFP_Advance.Enabled = bListPopulated
        mnuFP_Retard.Enabled = bListPopulated
        mnuFP_AdjustDays.Enabled = bListPopulated

        ' Enable Subset, Arr/Dep, and Find/Replace only if there are FPs in the list
        ' Also, enable Subset only if the Target FS version is installed
        mnuFP_Subset.Enabled = bListPopulated And bTargetFSVerInstalled
        mnuFP_TimeTable.Enabled = bListPopulated
        mnuFP_FindReplace.Enabled = bListPopulated

        ' Enable Normalize if there are FPs in the Flight Plan List:
        mnuFP_Normalize.Enabled = bListPopulated
        mnuFP_AdjustETA.Enabled = bListPopulated
        mnuFP_AdjustETD.Enabled = bListPopulated

        ' mnuFP_TextEditor and mnuFP_DeleteSelected should be enabled if 
        ' there is a selected item in the FP list
        bListPopulated = CBool(lbFP.SelectedIndex <> -1)
        mnuFP_DeleteSelected.Enabled = bListPopulated
        mnuFP_TextEditor.Enabled = bListPopulated
    End Sub 'mnuFP_Click
#Region "New"
    Private Sub mnuFP_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_New.Click, _
        mnuFP_Clear.Click
        If CheckForChanges("Discard FP file") Then
            ' New also empties the Aircraft List, while Clear keeps it.
            If sender Is mnuFP_New Then ClearACList(listAC_Main)
            sCurrentFPFile = ""
            bFSX_Airports = False
            listAP_Main.Clear()
            listFP_Main.Clear()
            APListChanged(-2, True, -1)
            FPListChanged(-2, True, -1)
            ClearBaseData()
        End If
    End Sub 'mnuFP_New_Click
#End Region 'New

#Region "Convert"
    Private Sub mnuFP_ConvertFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Convert.Click
        ConvertFPList9ToX(listFP_Main, listAC_Main, listAP_Main)
        FPListChanged(1, True, -2)
    End Sub 'mnuFP_ConvertFP_Click
#End Region 'Convert

#Region "Validate"
    Private Sub mnuFP_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Validate.Click
        Dim listInt_MissingAC As List(Of Integer)
        Dim listStr_MissingAP, listErr_FP As List(Of String)
        Dim listIntAC As New List(Of Integer)
        Dim listStrAP As New List(Of String)
        Dim Index_Iter_FP As Integer    ' Loop iterator variable
        Dim fpli_table As ListFP.FPListItem

        listInt_MissingAC = New List(Of Integer)
        listStr_MissingAP = New List(Of String)
        listErr_FP = New List(Of String)

        ' Plans are numbered from 1 so the error report matches the numbers the user sees.
        Index_Iter_FP = 1   ' Initialize loop iterator

        For Each fpli_table In listFP_Main
            ' listIntAC and listStrAP build up over all plans and are then reduced to the missing
            ' entries below.
            Common.ValidateFP(fpli_table, listAC_Main, listAP_Main, fTargetFSVer, Index_Iter_FP, listErr_FP, listIntAC, listStrAP, False, True)
            Index_Iter_FP += 1
        Next

        ' Produce a current error list only of missing ACs and APs
        ListMissingACsAndAPs(listAC_Main, listAP_Main, listIntAC, listStrAP, listInt_MissingAC, listStr_MissingAP)

        If listErr_FP.Count > 0 Then
            OutputListMsg(listErr_FP, "The Flight Plan List contains the following errors. (Reports of missing airports are advisory only " & vbCrLf &
             "and will not affect operation of the flight plans except at those airports.):", "Validation Report",
             listInt_MissingAC, listStr_MissingAP, "")
        Else
            MsgBox("Flight Plan List validates without error.")
        End If

    End Sub 'mnuFP_Validate_Click
#End Region 'Validate

#Region "Subset"

    Private Sub mnuFP_Subset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Subset.Click
        Subset.Open()
        ' Force the CheckForChanges function to return a positive result
        ' because subsetting results in a new file for which no saves can be done:
        sCurrentFPFile = ""
    End Sub 'mnuFP_Subset_Click

#End Region 'Subset

#Region "Arr/Dep"

    Private Sub mnuFP_ArrDep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_TimeTable.Click
        Dim nIndex As Integer

        nIndex = Arr_Dep.Open
        ' Negative or out-of-range results from the dialog mean no plan should be opened.
        If nIndex >= 0 AndAlso nIndex < lbFP.Items.Count Then
            ' Display and open the selected Flight Plan List item:
            lbFP.SelectedIndex = nIndex
            OpenFPListItem()
        End If
    End Sub 'mnuFP_ArrDep_Click

#End Region 'Arr/Dep

#Region "Find/Replace"

    Private Sub mnuFP_FindReplace_click_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_FindReplace.Click
        FPFindReplace.Open()
    End Sub 'mnuFP_FindReplace_click_Click

#End Region 'Find/Replace

#Region "Delete Selected"

    Private Sub mnuFP_DeleteSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_DeleteSelected.Click
        DeleteSelectedListItem_FP()
    End Sub 'mnuFP_DeleteSelected_Click

#End Region 'Delete Selected

#Region "FP Adjust menu items"

#Region "Adjust ETAs"

    Private Sub mnuFP_AdjustETAs(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_AdjustETA.Click
        Dim listIntegers_SelectedFPLI As New List(Of Integer)
        Dim SelectedIndexCollection As ListBox.SelectedIndexCollection
        Dim SLI As Integer
        Dim sMsg As String

        ' Transfer SelectedIndexColection(n) to listIntegers_SelectedFPLI:
        SelectedIndexCollection = lbFP.SelectedIndices
        ' The selected indexes are copied into a List because the adjustment routine takes List(Of
        ' Integer).
        For SLI = 0 To SelectedIndexCollection.Count - 1
            listIntegers_SelectedFPLI.Add(SelectedIndexCollection(SLI))
        Next SLI

        sMsg = "the selected Flight Plan List item"
        ' Check if any item is selected in the FP List:
        If listIntegers_SelectedFPLI.Count = 0 Then
            MsgBox("No item is selected in the Flight Plan List.")
            Exit Sub
        End If

        If listIntegers_SelectedFPLI.Count > 1 Then
            ' More than one FP item is selected:
            sMsg = "all selected Flight Plans List items"
        End If

        ' If the user still wants to go through with the adjustment, program flow for the ETA
        ' is handled by ListFP.AdjustETAforCruiseSpeed and that for the ETD
        ' is handled separately in mnuFP_AdjustETDs():

        If MsgBox("Please confirm that the ETAs for " & sMsg & " are to be adjusted.",
         MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub

        ' Be sure the currently selected item in the Leg and/or Flight Plan List (if any)
        ' has been saved before switching to the new one.
        If SaveCurrentChanges(True, False) = False Then Exit Sub

        ' Unsaved edits were committed above, so the adjustment works on current data, and
        ' GetCurrentFP then reloads the displayed plan.
        ListFP.AdjustETAforCruiseSpeed(listIntegers_SelectedFPLI)

        ' Save any changes to the current Flight Plan Item:
        GetCurrentFP()
    End Sub 'mnuFP_AdjustETAs

#End Region 'Adjust ETAs

#Region "Adjust ETDs"

    Private Sub mnuFP_AdjustETDs(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_AdjustETD.Click
        Dim listIntegers_SelectedFPLI As New List(Of Integer)
        Dim SelectedIndexCollection As ListBox.SelectedIndexCollection
        Dim SLI As Integer
        Dim sMsg As String
        Dim listIntegers_ErrorFPLI As New List(Of Integer)

        ' Transfer SelectedIndexCollection(n) to listIntegers_SelectedFPLI:
        SelectedIndexCollection = lbFP.SelectedIndices
        For SLI = 0 To SelectedIndexCollection.Count - 1
            listIntegers_SelectedFPLI.Add(SelectedIndexCollection(SLI))
        Next SLI

        sMsg = "the selected Flight Plan List item"

        ' Check if any item is selected in the FP List:
        If listIntegers_SelectedFPLI.Count = 0 Then
            MsgBox("No item is selected in the Flight Plan List.")
            Exit Sub
        End If

        If listIntegers_SelectedFPLI.Count > 1 Then
            ' More than one FP item is selected:
            sMsg = "all selected Flight Plans List items"
        End If

        If MsgBox("Please confirm that the ETD for " & sMsg & " are to be adjusted based on minimum sit-time",
         MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub

        ' Be sure the currently selected item in the Leg List (if any)
        ' has been saved before switching to the new one.
        If SaveCurrentChanges(True, False) = False Then Exit Sub

        ' The returned indexes are the plans that could not be adjusted; they are 0-based.
        listIntegers_ErrorFPLI = ListFP.AdjustETDsForSitTime(listIntegers_SelectedFPLI)

        ' Save any changes to the current Flight Plan Item:
        GetCurrentFP()

        sMsg = "All selected flight plans"
        If listIntegers_ErrorFPLI.Count > 0 Then
            sMsg &= " except"
            For SLI = 0 To listIntegers_ErrorFPLI.Count - 1
                'Since sLI is an index and the select Flight Plan List items are numbered starting with 1, add a 1 to sLI
                sMsg &= " " & (listIntegers_ErrorFPLI(SLI) + 1).ToString & ","
                ' Each plan that failed is selected in turn.
                lbFP.SelectedIndex = listIntegers_ErrorFPLI(SLI)
            Next SLI
            ' This drops the trailing comma, so "except 3, 7," becomes "except 3, 7".
            sMsg = sMsg.Substring(0, sMsg.Length - 1)
        End If
        MsgBox(sMsg & " updated.")

    End Sub 'mnuFP_AdjustETDs

#End Region 'Adjust ETDs

#Region "Advance/Retard"
    Private Sub mnuFP_AdjustTime(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Advance.Click, mnuFP_Retard.Click
        Dim nMinutes As Integer


        ' If the user wants to save any changes to the FP Edit boxes, which must be done before the
        ' adjustment, invalid or incomplete data will force an exit:
        If SaveCurrentChanges(False, False) = False Then Exit Sub

        If sender Is mnuFP_Advance Then
            ' The value is in minutes and is passed to AdjustFPTimes. Advance uses -60 and Retard
            ' uses +60.
            nMinutes = -60
        Else
            nMinutes = 60
        End If

        ListFP.AdjustFPTimes(nMinutes)

        ' Reread the FP list item in case it is the current one so that the changes
        ' are reflected in lbLegs.
        GetCurrentFP()
    End Sub 'mnuFP_AdjustTime
#End Region 'Advance/Retard

#Region "Change Days"
    Private Sub mnuFP_AdjustFSXDays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_AdjustDays.Click

        ' If the user wants to save any changes to the FP Edit boxes, which must be done before the
        ' adjustment, invalid or incomplete data will force an exit:
        If SaveCurrentChanges(False, False) = False Then Exit Sub

        ListFP.AdjustFSXDays()

        ' Reread the FP list item since the FP in the FP List may have changed so that 
        ' lbLegs is updated:
        GetCurrentFP()

    End Sub 'mnuFP_AdjustFSXDays_Click
#End Region 'Change Days

#Region "Normalize"
    Private Sub mnuFP_Normalize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuFP_Normalize.Click
        ActivityLevel.Open()
    End Sub 'mnuFP_Normalize_Click
#End Region 'Normalize

#End Region 'FP Adjust menu items

#Region "Local variables"

#Region "Sit minimum"

    Private Sub mnuFP_Sit_Minimum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Sit_Minimum.Click
        ' The sign of nSit_Minimum records whether the option is on, while its magnitude keeps the
        ' minutes, so turning it off and on again restores the last value. A zero value cannot
        ' carry this flag because -0 is 0.
        nSit_Minimum = -(nSit_Minimum)
    End Sub 'mnuFP_Sit_Minimum_Click

    Private Sub tbSit_Minimum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSit_Minimum.LostFocus
        ' The menu's Checked state goes with the text so the entered value is stored with the
        ' matching sign.
        UserInput_Integer_Positive_Checked_Menu(tbSit_Minimum, nSit_Minimum, mnuFP_Sit_Minimum.Checked, "Minimum sit-time")
    End Sub 'tbSit_Minimum_LostFocus

#End Region 'Sit minimum

#Region "ETD preset"

    Private Sub mnuFP_ETDPreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_ETDPreset.Click
        ' The sign of nETDPreset works as an on/off flag in the same way as nSit_Minimum, and zero
        ' cannot carry it.
        nETDPreset = -(nETDPreset)
    End Sub 'mnuFP_ETDPreset_Click

    Private Sub tbETDPreset_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbETDPreset.LostFocus
        UserInput_Integer_Positive_Checked_Menu(tbETDPreset, nETDPreset, mnuFP_ETDPreset.Checked, "ETD preset")
    End Sub 'tbETDPreset_LostFocus

#End Region 'ETD preset

#End Region 'Local variables

#End Region 'Flight Plan menu

#Region "Aircraft menu"
#Region "Open"

    Private Sub mnuAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft.DropDownOpening
        Dim bListPopulated, bLegListPopulated As Boolean

        ' Determine whether the Aircraft List is populated:
        bListPopulated = cbAC.Items.Count > 0

        ' Determine whether a FP is currently in the FP List:
        bLegListPopulated = lbFP.Items.Count > 0

        ' Aircraft Save needs changes to the list, and it stays off after a merge.
        mnuAC_Save.Enabled = bACListChanged AndAlso Not bDisableACSave
        mnuAC_DeleteUnused.Enabled = bListPopulated AndAlso bLegListPopulated

        mnuAC_Delete.Enabled = bListPopulated
        mnuAC_Clear.Enabled = bListPopulated
        mnuAC_Merge.Enabled = bListPopulated

        ' You should not be able to get here without at least 1 Aircraft
        ' Even if merging and placing into aircraft.aip, you will still have 1 Aircraft
        mnuAC_SaveAs.Enabled = bListPopulated

        ' Text Editor would work even with 0 Aircraft though not meaningul
        mnuAC_TextEditor.Enabled = bListPopulated
        mnuAC_Renumber.Enabled = bListPopulated

        mnuAC_AddSingle.Enabled = bTargetFSVerInstalled
        ' Restore Cruise, Check Missing and Check Duplicates also need the target simulator
        ' version installed.
        bListPopulated = bListPopulated And bTargetFSVerInstalled
        mnuAC_RestoreCruise.Enabled = bListPopulated
        mnuAC_CheckMissing.Enabled = bListPopulated
        mnuAC_CheckDuplicates.Enabled = bListPopulated

        ' These menu items require a listbox item to be selected
        bListPopulated = CBool(GetACListItem_Selected().RefNo <> -1)
        mnuAC_Modify.Enabled = bListPopulated
        mnuAC_Substitute.Enabled = bListPopulated
        mnuAC_DeleteSelected.Enabled = bListPopulated
        mnuAC_FindACInTraffic.Enabled = bListPopulated

    End Sub

    Private Sub mnuAC_Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuAC_Load.Click, mnuAC_Merge.Click

        Dim bMerge As Boolean

        bMerge = CBool(sender Is mnuAC_Merge)

        ' Merge adds to the current list, so it skips the unsaved-changes prompt and the
        ' reference-number warning.
        If Not bMerge AndAlso CheckForChanges("Load new aircraft file") = False Then Exit Sub

        ' Warn user if the Aircraft List is altered:
        If lbFP.Items.Count > 0 AndAlso Not bMerge AndAlso _
         MsgBox("WARNING!  The reference numbers in the Aircraft List may no longer match those " & _
         "in the Flight Plan List.  Continue?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel _
         Then Exit Sub

        ' Once the user has decided to change the Aircraft List, disable the Save function 
        ' so that the old file cannot be saved over the new one.  Such a function could be restored,
        ' but it would require some upgrade of programming effort:
        bDisableACSave = bMerge

        If Not bMerge Then listAC_Main.Clear()

        ACListChanged(-2, False, -1)

        LoadFile(GetFileToOpen(sLastACDir, True, "Aircraft", "**", "Select Aircraft File"), Nothing, _
         listAC_Main, Nothing)

        ' This flag keeps File > Save enabled after an aircraft load, even when CheckForChanges
        ' reports nothing.
        bNewACList = True
        ACListChanged(-2, True, -1)

    End Sub 'mnuAC_Load_Click

    Private Sub mnuAC_RestoreCruise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuAC_RestoreCruise.Click
        RestoreCruiseSpeeds()
    End Sub 'mnuAC_RestoreCruise_Click

    Private Sub mnuAC_CheckMissing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuAC_CheckMissing.Click
        Dim listStrMissingCMs, listStrMissingTxtDrs, listStrMsg As List(Of String)
        Dim Index_Acft As Integer

        listStrMissingCMs = New List(Of String)
        listStrMissingTxtDrs = New List(Of String)
        listStrMsg = New List(Of String)

        ' Check the Aircraft list for any aircraft models and textures not installed
        CheckMissingACs(listStrMissingCMs, listStrMissingTxtDrs, fTargetFSVer)

        If listStrMissingCMs.Count > 0 Or listStrMissingTxtDrs.Count > 0 Then
            If listStrMissingCMs.Count > 0 Then
                listStrMsg.Add("The following aircraft do not appear to be available for " & _
                 sTargetFSVer & ": " & _
                 UniqueListMsg(listStrMissingCMs, True))
            End If

            If listStrMissingTxtDrs.Count > 0 Then
                If listStrMsg.Count > 0 Then
                    ' Skip a line
                    listStrMsg.Add("")
                End If
                listStrMsg.Add("The following texture folders for the indicated AI aircraft are missing:")
                For Index_Acft = 0 To listStrMissingTxtDrs.Count - 1
                    listStrMsg.Add("   - " & listStrMissingTxtDrs(Index_Acft))
                Next Index_Acft
            End If

            OutputMsg(listStrMsg)
        Else
            MessageBox_NonModal.MsgBox_NonModal(
             "All aircraft in the Aircraft List and their required textures are installed for " & _
             sTargetFSVer, 0, 2000, False)
        End If
    End Sub 'mnuAC_CheckMissing_Click

    Private Sub mnuAC_CheckDuplicates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuAC_CheckDuplicates.Click


        CheckDuplicateACs(fTargetFSVer)

    End Sub 'mnuAC_CheckDuplicates_Click

#End Region 'Open

#Region "Buttons"

#Region "Add/Insert/Modify"
    Private Sub mnuAC_Collect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_BulkAdd.Click
        ' Used to collect additional AI aircraft to the Aircraft List
        Dim listString_Report As New List(Of String)
        Dim ListAcftFileItem_Selected As New ACFileItem
        Dim Index_Available, Index_Available_Start, Index_Aircraft_List As Integer
        Dim sErr As String
        Dim bRefNosAdjusted As Boolean
        Dim listACFileItem_Available As List(Of ACFileItem)

        ' Update Aircraft List from the Available Aircraft List:

        listACFileItem_Available = CollectAircraft.Open("Add Additional Aircraft", True, SelectionMode.MultiExtended, False)

        ' Because AI aircraft can be loaded whether or not the FP list is populated, 
        ' bFPListPopulated is not used here as elsewhere in order to trigger loading of new AI aircraft
        ' into the currently empty Aircraft List. bFPListPopulated is used elsewhere when the Aircraft
        ' List cannot be changed while flight plans are present,
        ' Use this command when adding to existing AI aircraft (e.g., user collects/adds 
        ' a second set of AI aircraft to an existing list)

        ' Prevent refresh of listbox until updating is complete:
        cbAC.BeginUpdate()

        ' Initialize the error string used in the control boxes:
        sErr = ""
        ' Each new aircraft takes the first free reference number at or above the previous one
        ' plus one, starting from nRefNo_Start. For example, if nRefNo_Start is 1 and numbers 1, 2
        ' and 4 are in use, three new aircraft get 3, 5 and 6, and bRefNosAdjusted becomes True.
        Index_Available = nRefNo_Start
        bRefNosAdjusted = False
        ' An empty result skips the loop. The final "updated" message then does not appear,
        ' because it needs at least one aircraft.
        For Index_Aircraft_List = 0 To listACFileItem_Available.Count - 1
            ' Find the next available Reference Number, starting with and incrementing
            ' by one the current value of Index_Available:
            Index_Available_Start = Index_Available
            Do Until GetACListIndex_RefNo(listAC_Main, Index_Available) = -1
                ' The Aircraft List contains an item with this reference number,
                ' so get another:
                Index_Available += 1
            Loop

            ' Any skipped number, for any aircraft, sets the flag once for the whole batch; the
            ' report only says that some numbers moved, not which ones.
            bRefNosAdjusted = bRefNosAdjusted Or CBool(Index_Available <> Index_Available_Start)

            ' Update the Aircraft List with the next Available Reference Number and update
            ' the display:

            ' Do not refresh Cbo_Aircraft here; Doing the update here ensures that
            ' the reference numbers in Lbo_AircraftAvailable will be strictly compliant
            ' with Lbo_Aircraft. Other code rewrites Lbo_AircraftAvailable in response to the
            ' user clearing/adding/deleting from the Aircraft List.

            ListAcftFileItem_Selected = listACFileItem_Available(Index_Aircraft_List)
            MakeACListItem(listAC_Main, Index_Available, ListAcftFileItem_Selected.Cruise, ListAcftFileItem_Selected.Title,
             ListAcftFileItem_Selected.Folder, -2, sErr, False, False)

            ' No need to handle variable "IsLoadFile" because when loading a file containing
            ' aircraft references, if the file has aircraft missing from the Aircraft List, they will
            ' be loaded automatically.

            If sErr <> "" Then
                listString_Report.Add("""" & ListAcftFileItem_Selected.Title & """ " & sErr)
            End If

            ' Bump the index for the next Available Reference Number:
            Index_Available += 1
        Next Index_Aircraft_List
        cbAC.EndUpdate()

        ' No end code for AI aircraft is needed as the LoadFiles sub will take care of it.
        ' (In LoadFiles, the End code is written to a member of the list control.)

        ACListChanged(1, True, -1)

        If bRefNosAdjusted Then listString_Report.Add("One or more reference numbers were adjusted to avoid duplication.")

        If listString_Report.Count > 0 Then
            OutputListMsg(listString_Report, "The following errors/situations were encountered:", "CREATE/ADD TO AIRPORT LIST", Nothing, Nothing, "")
        ElseIf listACFileItem_Available.Count > 0 Then
            MessageBox_NonModal.MsgBox_NonModal("Aircraft List updated", 0, 2000, False)
        End If
    End Sub 'mnuAC_Collect_Click

    Private Sub mnuAC_AddModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_Modify.Click, mnuAC_AddSingle.Click, mnuAC_OpenEditor.Click
        Dim nIndex As Integer


        nIndex = -1
        ' Add and Open Editor pass -1 so the editor starts on a new aircraft, while Modify passes
        ' the current selection.
        If sender Is mnuAC_Modify Then nIndex = cbAC.SelectedIndex


        AircraftEditor.Open(nIndex, True)

        ' Determine whether any aircraft were added:
        If bACListChanged Then ACListChanged(1, True, -2)

    End Sub 'mnuAC_AddModify_Click

#End Region 'Add/Insert/Modify

#Region "Subsitute"
    Private Sub mnuAC_Substitute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAC_Substitute.Click
        Dim LocationPoint As System.Drawing.Point

        ' Set the location of the MissingACs form so that it is located to the upper-right
        ' of the Aircraft List. This location was chosen so that the form will not block access
        ' to the AircraftEditor form to which it returns:

        LocationPoint = Me.Location

        ' For example, a form at X=100 and 800 wide places the substitute form at X=890, 50 pixels
        ' below the form's top.
        LocationPoint.X += Me.Width - 10
        LocationPoint.Y += 50

        MissingACs.SubstituteAC(cbAC.SelectedIndex, LocationPoint, False)

        ACListChanged(1, True, -2)
    End Sub 'mnuAC_Substitute_Click

#End Region 'subsitute

#End Region 'Buttons

#End Region 'Aircraft menu

End Class 'FPEditor
