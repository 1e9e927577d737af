Partial Public Class FPEditor
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelp_CheckUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_OpenEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Traffic_MissingACs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents gbTarget As System.Windows.Forms.GroupBox
    Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
    Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
    Friend WithEvents mnuOptions_ShowMissingACs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Traffic_UnusedACs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnUpdateSelectedLegs As System.Windows.Forms.Button
    Friend WithEvents mnuOptions_ShowMainPanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_CheckDuplicates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptions_Tooltips As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_Substitute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions_AlwaysRenumberACs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions_UseACCfgCruiseSpeed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Open_Traffic As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents cmnuFP_Timetable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAP_Show As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuAP_Show_Name As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAP_Show_City As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAP_Show_UTCOffset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_CheckVisit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbCheckVisit As System.Windows.Forms.ToolStripTextBox
#End Region

#Region "Form data"
    ''' <summary>
    ''' Single shared editor window; Nothing until Open is first called.
    ''' </summary>
    Friend Shared frmFPEditor As FPEditor = Nothing

    ''' <summary>
    ''' -1 until Open supplies an index.
    ''' </summary>
    Private Shared iFP_Open As Integer = -1
#End Region

    Friend Shared Sub Open(ByVal iFP As Integer)
        ' Stored before the form is created or shown, so it already holds the requested plan when
        ' the window appears.
        iFP_Open = iFP
        ' Only one editor is ever created; later calls re-show and focus the existing window. It is
        ' the default instance, which callers such as FPEditor.SaveCurrentChanges reach.
        If frmFPEditor Is Nothing Then
            frmFPEditor = My.Forms.FPEditor
            frmFPEditor.Show()
        Else
            ' The window may have been hidden by FPEditorShow_Toggle rather than closed.
            frmFPEditor.Visible = True
            frmFPEditor.Focus()
        End If
        ' setup title bar
        SetTitleBar(sCurrentFPFile_TitleBar, False)

        'set up some items that can be done only after the form object is activated
        frmFPEditor.cbAC.DrawMode = DrawMode.OwnerDrawFixed
        frmFPEditor.lbFP.DrawMode = DrawMode.OwnerDrawFixed

    End Sub

    Private Sub FPEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sZone() As String

        'attach the context menus, as the main panel does for its aircraft list
        lbFP.ContextMenuStrip = cmnuFP
        cbAC.ContextMenuStrip = cmnuAC
        lbAP.ContextMenuStrip = cmnuAP

        'time zones read from Timezones.txt at start-up: "offset in hours|description"
        For Each s As String In listTimeZones
            sZone = Split(s, "|")
            cbTimeZone.Items.Add(New Time_and_TimeZones.TimeZone(CInt(Val(sZone(0)) * 60), sZone(1).Trim))
        Next

        'settings the main panel loaded; summer/standard before local time, which defaults to standard
        ParrotButtons()
        chkUseIATA.Checked = bUseIATA
        rbSumTime.Checked = bUseSummerTime
        rbStdTime.Checked = Not bUseSummerTime
        chkLocalTime.Checked = bUseLocalTime
        cbTimeZone.SelectedIndex = cbTimeZone.FindStringExact(sTimeZone)
        mnuFP_Sit_Minimum.Checked = nSit_Minimum > 0
        tbSit_Minimum.Text = Math.Abs(nSit_Minimum).ToString
        mnuFP_ETDPreset.Checked = nETDPreset > 0
        tbETDPreset.Text = Math.Abs(nETDPreset).ToString

        'lists already loaded; the leg editor starts empty
        FPListChanged(0, True, -1)
        ACListChanged(0, True, -1)
        APListChanged(0, True, -1)
        ClearBaseData()
        EnableTimeZoneSelection()

        'the plan asked for by Open
        If iFP_Open >= 0 AndAlso iFP_Open < lbFP.Items.Count Then
            lbFP.SelectedIndex = iFP_Open
            OpenFPListItem()
        End If
    End Sub

    Private Sub FPEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If CheckForChanges("Close") Then
            'a later Open makes a new editor
            frmFPEditor = Nothing
            'with the main panel hidden (editor opened at start-up or "Hide Main Panel"), closing the editor ends the program
            If Not Main_Panel.Visible Then Main_Panel.Close()
        Else
            e.Cancel = True
        End If
    End Sub

    Friend Shared Function FPEditorOpen() As Boolean
        ' True even while the window is hidden; use FPEditorVisible to tell the two apart.
        Return Not frmFPEditor Is Nothing
    End Function

    Friend Shared Function FPEditorVisible() As Boolean
        Return (Not frmFPEditor Is Nothing) AndAlso (frmFPEditor.Visible = True)
    End Function


    Friend Shared Sub FPEditorShow_Toggle()
        ' Does nothing before the first Open; hiding keeps the form and its data.
        If frmFPEditor Is Nothing Then Exit Sub
        frmFPEditor.Visible = Not frmFPEditor.Visible
    End Sub


    'select a particular FP in the lpFP list
    Friend Shared Sub FPEditorSelectFP(ByVal iFPIndex As Integer)
        If Not frmFPEditor Is Nothing Then
            ' An out-of-range index, including a negative one, clears the selection instead of
            ' raising an error.
            If iFPIndex >= 0 AndAlso iFPIndex < frmFPEditor.lbFP.Items.Count Then
                frmFPEditor.lbFP.SelectedIndex = iFPIndex
            Else
                frmFPEditor.lbFP.SelectedIndex = -1 ' nothing selected
            End If
        End If
    End Sub
    'release the temp top-most property of a FPEditor
    Friend Shared Sub KillOnTop()
        If Not frmFPEditor Is Nothing Then
            ' Activates the editor before clearing TopMost.
            frmFPEditor.Activate()
            frmFPEditor.TopMost = False ' cancels OnTop
        End If
    End Sub

    'parrot the 4 new buttons at the bottom row of the main panel to the FP editor button
    Friend Shared Sub ParrotButtons()
        If Not frmFPEditor Is Nothing Then
            ' One-way copy of the main panel's choices into the editor.
            frmFPEditor.rbFS9.Checked = Main_Panel.rbFS9.Checked
            frmFPEditor.rbFSX.Checked = Main_Panel.rbFSX.Checked
            frmFPEditor.rbRefNo.Checked = Main_Panel.rbRefNo.Checked
            frmFPEditor.rbTitle.Checked = Main_Panel.rbTitle.Checked
        End If
    End Sub


    'refresh the FP listing to match the FP list
    Friend Shared Sub FPListChanged(ByVal fUpdated As Integer, _
                                    ByVal bUpdateList As Boolean, _
                                    ByVal iSel As Integer)
        ' fUpdated codes: 0 leaves bFPListChanged as it is, a positive value sets it, a negative
        ' value clears it, and -2 also empties the list. The flag is updated even when the editor
        ' is not open.
        If fUpdated <> 0 Then ' only if a value is provided
            'update status if supplied, otherwise just update the guilistbox
            bFPListChanged = (fUpdated > 0)
        End If
        If Not frmFPEditor Is Nothing Then ' update form if it exists
            'clear this list anyway for deletion or new loads
            If fUpdated = -2 Then   ' clear list on command
                ' With -2 the list is emptied before a kept selection (iSel = -2) is read, so the
                ' read gives -1 and nothing is reselected.
                frmFPEditor.lbFP.Items.Clear()
            End If
            'refresh other items
            frmFPEditor.lblFPListChanged.Visible = bFPListChanged ' show the list changed
            'get the current selection; rebuild the list
            If iSel = -2 Then
                ' The selection must be read before the rebuild below, because clearing Items
                ' drops it.
                iSel = frmFPEditor.lbFP.SelectedIndex
            End If
            If bUpdateList = True Then
                'refresh main FP list
                frmFPEditor.lbFP.BeginUpdate()
                frmFPEditor.lbFP.Items.Clear()
                For iFP As Integer = 0 To listFP_Main.Count - 1
                    frmFPEditor.lbFP.Items.Add(frmFPEditor.FPListItem_String(iFP))
                Next iFP
                frmFPEditor.lbFP.EndUpdate()
                'change selection mode and start collecting more selections
                frmFPEditor.lbFP.SelectionMode = SelectionMode.MultiExtended
            End If
            ' An iSel of -1 or out of range leaves the rebuilt list with nothing selected.
            If iSel >= 0 AndAlso iSel < frmFPEditor.lbFP.Items.Count Then
                frmFPEditor.lbFP.SelectedIndex = iSel ' moves slider / selected index
            End If
        End If
    End Sub

    'refresh the aircraft listing
    Friend Shared Sub ACListChanged(ByVal fUpdated As Integer, _
                                    ByVal bUpdateList As Boolean, _
                                    ByVal iSel As Integer)
        If fUpdated <> 0 Then   ' need to set a value
            bACListChanged = (fUpdated > 0)
            ' Only -2 resets bACListCreated; -1 clears the changed flag but keeps the created
            ' state.
            If fUpdated = -2 Then ' need to set boolean created, too
                bACListCreated = False
            End If
        End If
        If Not frmFPEditor Is Nothing Then
            'clear this if starting or loading a new FP file
            If fUpdated = -2 Then
                frmFPEditor.cbAC.Items.Clear()
            End If
            'change label
            frmFPEditor.lblACListChanged.Visible = bACListChanged Or bACListCreated
            'get selection that currently exists and is to be restored
            If iSel = -2 Then
                iSel = frmFPEditor.cbAC.SelectedIndex
            End If
            'update the list as well
            If bUpdateList = True Then
                'refresh aircraft list
                frmFPEditor.cbAC.BeginUpdate()
                frmFPEditor.cbAC.Items.Clear()
                ' The text depends on rbRefNo, so the list must be rebuilt when that option
                ' changes for FindString below to match.
                For Each ACitem As listAC.ACListItem In listAC_Main
                    frmFPEditor.cbAC.Items.Add( _
                        listAC.ACListItem_ToString(ACitem, frmFPEditor.rbRefNo.Checked))
                Next ACitem
                frmFPEditor.cbAC.EndUpdate()
            End If
            'set the selection (not based on AC ID)
            If iSel >= 0 AndAlso iSel < listAC_Main.Count Then

                ' FindString returns the first item starting with this text, or -1 if there is
                ' none, in which case the selection is left unchanged.
                iSel = frmFPEditor.cbAC.FindString( _
                    listAC.ACListItem_ToString(listAC_Main.Item(iSel), _
                                               frmFPEditor.rbRefNo.Checked)) ' index possibly corresponds to ID+1
                'set selection
                If iSel >= 0 Then
                    frmFPEditor.cbAC.SelectedIndex = iSel ' moves slider / selected index
                End If

            End If
        End If
        'refresh the aircraft list in the main panel
        If fUpdated = -2 Then
            ' The main panel list is refreshed whether or not the editor exists.
            Main_Panel.RefreshACList()
        Else
            Main_Panel.RefreshACList()
        End If
    End Sub


    'refresh the airport listing
    Friend Shared Sub APListChanged(ByVal fUpdated As Integer, _
                                    ByVal bUpdateList As Boolean, _
                                    ByVal iSel As Integer)
        If Not frmFPEditor Is Nothing Then
            'clear this list anyway for deletion or new loads
            If fUpdated = -2 Then   ' clear list on command
                frmFPEditor.lbAP.Items.Clear()
            End If
            'get the current selection; rebuild the list
            If iSel = -2 Then
                iSel = frmFPEditor.lbAP.SelectedIndex
            End If
            If bUpdateList = True Then
                'refresh airport list
                frmFPEditor.lbAP.BeginUpdate()
                frmFPEditor.lbAP.Items.Clear()
                For iAP As Integer = 0 To listAP_Main.Count - 1
                    frmFPEditor.lbAP.Items.Add(frmFPEditor.APListItem_String(iAP))
                Next iAP
                'resort the list
                frmFPEditor.lbAP.Sorted = False
                frmFPEditor.lbAP.Sorted = True
                frmFPEditor.lbAP.EndUpdate()
            End If
            ' The list is sorted, so iSel is a position in the displayed order, not an index into
            ' listAP_Main.
            If iSel >= 0 AndAlso iSel < frmFPEditor.lbAP.Items.Count Then
                frmFPEditor.lbAP.SelectedIndex = iSel ' moves slider / selected index
            End If
        End If
    End Sub

    'update list of legs in the current FP and the form label
    Friend Shared Sub LGListChanged(ByVal fUpdated As Integer, _
                                    ByVal bUpdateList As Boolean, _
                                    ByVal iSel As Integer)
        Dim bNotLastLegSelectedInList As Boolean
        Dim bCurrentLegNoDest As Boolean

        Dim listSelected As New Collections.Generic.List(Of Integer)
        Dim iSelectedItemIndex As Integer
        If Not frmFPEditor Is Nothing Then
            ' Unlike the other lists, the leg flags are only updated while the editor exists. A
            ' positive value keeps bLGListChanged set until -2 clears it.
            If fUpdated <> 0 Then   ' need to set a value
                bLGListChanged = bLGListChanged Or (fUpdated > 0)
                If fUpdated = -2 Then ' need to set boolean created, too
                    frmFPEditor.ClearLegListItem(-1)
                    bLGListChanged = False
                End If
                'other status: no current entry change
                frmFPEditor.bCurrentLGChanged = False

            End If
            frmFPEditor.lblLGListChanged.Visible = bLGListChanged ' show the list changed

            'get the current selection; rebuild the list
            If iSel = -2 Then  ' -2: reloading whole list
                'store selection and restore with item is selected
                With frmFPEditor.lbLegs.SelectedIndices
                    For iSelectedItemIndex = 0 To .Count - 1
                        listSelected.Add(.Item(iSelectedItemIndex))
                    Next
                End With

            End If

            'update the list as well
            If bUpdateList = True Then
                'refresh leg list
                frmFPEditor.lbLegs.BeginUpdate()
                frmFPEditor.lbLegs.Items.Clear()
                For iLGIndex As Integer = 0 To listLG_DpyCtrl.Count - 1
                    ' Only the count matters here: one blank placeholder is added per entry in
                    ' listLG_DpyCtrl.
                    frmFPEditor.lbLegs.Items.Add("")
                Next iLGIndex
                frmFPEditor.lbLegs.EndUpdate()
            End If
            'set the selection
            If (iSel >= 0) And (iSel < frmFPEditor.lbLegs.Items.Count) Then
                frmFPEditor.lbLegs.SelectedIndex = iSel ' moves slider / selected index
            ElseIf iSel = -2 Then
                'restore the previous selections
                For iSelectedItemIndex = 0 To listSelected.Count - 1
                    ' Each stored index is reapplied and clamped to the last item. On an empty
                    ' list the clamp gives -1, which clears the selection.
                    frmFPEditor.lbLegs.SelectedIndex = _
                        Math.Min(listSelected.Item(iSelectedItemIndex), frmFPEditor.lbLegs.Items.Count - 1)
                Next
            End If
            ' Records whatever selection survived the rebuild, -1 if none.
            iLastSelectedLG = frmFPEditor.lbLegs.SelectedIndex

            'refresh other parts of the editor
            'refresh other command button availability
            Dim icount As Integer = listLG_Main.Count
            ' True whenever any leg is selected.
            bNotLastLegSelectedInList = Not frmFPEditor.lbLegs.SelectedIndex = -1
            frmFPEditor.btnLegDelete.Enabled = bNotLastLegSelectedInList

            'only current data entry leg has blank destination
            bCurrentLegNoDest = currentLG.Dest_ICAO = ""
            ' Insert needs exactly one selected leg and a current leg with a destination.
            frmFPEditor.btnLegInsert.Enabled = bNotLastLegSelectedInList And Not bCurrentLegNoDest And _
                frmFPEditor.lbLegs.SelectedIndices.Count = 1
            'disable adding a leg to an empty FP; insert 'new leg' onto null leg instead
            frmFPEditor.btnLegAdd.Enabled = (icount > 0) And Not bCurrentLegNoDest And (frmFPEditor.lbLegs.SelectedIndex >= 0)

            ' A new FP is allowed when there are no legs or the current leg is complete.
            frmFPEditor.btnFPNew.Enabled = (icount = 0) Or Not bCurrentLegNoDest
            'enable the FP save controls
            frmFPEditor.EnableSaveFPControls()

            'the the rest of the base data buttons
            frmFPEditor.EnableBaseFields()

            'enable or disable leg controls
            frmFPEditor.EnableLegFields()

            'enable the Time, Alt/Spd cluster
            frmFPEditor.EnableLegSaveButtons()

            'if label changes controls (including AC box), do that now
            frmFPEditor.EnableConsControls()
        End If


    End Sub

    ' handle a new source file by setting the title bar and clearing the editor data
    Friend Shared Sub NewSourceFile(ByRef sPath As String, _
                                    ByVal bMerge As Boolean)
        ' Figure out the base name and set the main title bar
        SetTitleBar(sPath, bMerge)
        ' The title bar is set even when the editor is not open.
        If Not frmFPEditor Is Nothing Then
            'refresh flight plan, aircraft and airport lists
            FPListChanged(-1, True, -1) ' -1 = mark unchanged, True = rebuild, -1 = no selection
            ACListChanged(-1, True, -1)
            APListChanged(-1, True, -1)
            'clear the leg display table too
            listLG_DpyCtrl.Clear()
            frmFPEditor.ClearBaseData()
            frmFPEditor.ClearLegData()
            ' -2 clears the current leg item and resets the leg changed flags for the new file.
            LGListChanged(-2, True, -1)
        End If
    End Sub

End Class
