''' <summary>
''' A modal form builds a list of AI aircraft titles read from aircraft.cfg folders and hands the
''' picked entries back to the caller. Open configures and shows the form, then returns the shared
''' listAcs, which btnSave_Click fills just before closing. Choosing FS9 or FSX scans every aircraft
''' folder of that version, while Select scans folders ticked in a tree. Both paths fill
''' listAircraft through MakeAircraftList and then the listbox through ShowACInList. EnableControls
''' is re-run after each change so the buttons match the list and selection.
''' </summary>
Public Class CollectAircraft

    Private sACFolders As String = ""
    ''' <summary>
    ''' Folders picked with Select, or gathered during a full scan; its count is what enables Scan.
    ''' </summary>
    Private listACFolders As New List(Of String)
    ''' <summary>
    ''' One entry per title found in the scanned folders; saving looks titles up here to return full
    ''' items.
    ''' </summary>
    Private listAircraft As New List(Of ACFileItem)

#Region "Module-Level Variables"
    ''' <summary>
    ''' Shared so Open can set it before the form exists; ShowACInList reads it to hide titles
    ''' already in the main list.
    ''' </summary>
    Private Shared bShowOnlyUnused As Boolean = False
    ''' <summary>
    ''' Open resets this to an empty list, so a dialog closed without saving returns an empty list.
    ''' </summary>
    Private Shared listAcs As New List(Of ACFileItem)
#End Region

    Friend Shared Function Open(ByVal sTitle As String, ByVal bAncilliary As Boolean, ByVal selectionmode As SelectionMode, ByVal bShowOnlyUnused_ As Boolean) As List(Of ACFileItem)
        Dim frm As CollectAircraft = Nothing

        bShowOnlyUnused = bShowOnlyUnused_
        listAcs = New List(Of ACFileItem)   'Clear previous picks.

        frm = New CollectAircraft()
        frm.Text = sTitle 'caller provides
        ' Without the ancillary tools the form shrinks to the listbox plus equal margins, e.g.
        ' listbox at X=12 and width 300 gives a client width of 324.
        If Not bAncilliary Then
            frm.btnScan.Visible = False
            frm.btnUp.Visible = False
            frm.btnDn.Visible = False
            frm.btnDelete.Visible = False
            frm.lblRefNo.Visible = False
            frm.tbRefNo.Visible = False
            frm.ClientSize = New Size(frm.lbAC.Width + frm.lbAC.Location.X * 2, frm.ClientSize.Height)
        End If
        frm.lbAC.SelectionMode = selectionmode
        'For single-select, hide [Use All] button
        If selectionmode = SelectionMode.One Then
            frm.btnSaveAll.Visible = False
            ' Centres Save in the space left by the hidden Use All button.
            frm.btnSave.Location = New Point((frm.ClientSize.Width - frm.btnSave.Width) \ 2, frm.btnSave.Location.Y)
        End If

        frm.ShowDialog()

        ' listAcs is shared, so the picks stay readable after the form is disposed.
        frm.Dispose()
        frm = Nothing

        'Let the caller know if there were any modifications.
        Return listAcs
    End Function

    Private Sub CollectAircraft_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sizMe As New Size
        Dim pntMe As New Point

        ' If this checks rbFS9 or rbFSX, rbVer_CheckedChanged fires and scans that version while
        ' the form loads.
        Common.SetFSVerRBs(rbFS9, rbFSX, Common.fTargetFSVer, True)

        tbRefNo.Text = "1"

        EnableControls()

    End Sub

    ''' <summary>
    ''' Up needs exactly one selected item that is not first, and Down one that is not last. Save
    ''' needs any selection, and Use All needs a multi-select list.
    ''' </summary>
    Private Sub EnableControls()
        Dim bOK As Boolean

        btnScan.Enabled = (listACFolders.Count > 0)

        bOK = (lbAC.SelectedIndices.Count = 1)  'One and only one.
        btnUp.Enabled = bOK AndAlso lbAC.SelectedIndex > 0
        btnDn.Enabled = bOK AndAlso lbAC.SelectedIndex < lbAC.Items.Count - 1
        btnDelete.Enabled = (lbAC.SelectedIndices.Count > 0)

        bOK = (lbAC.Items.Count > 0)
        lblRefNo.Enabled = bOK
        tbRefNo.Enabled = bOK

        btnSave.Enabled = (lbAC.SelectedIndex <> -1)
        btnSaveAll.Enabled = (lbAC.SelectionMode <> SelectionMode.One)
    End Sub


#Region "Scan Folders into list, Add to Listbox"

    ''' <summary>
    ''' Clears listAC, then adds one ACFileItem per AI title; all titles from one folder share that
    ''' folder's cruise speed. It returns an error text, or "" on success. An empty folder list
    ''' means scan all folders of version fFSVer, which must be 0 or 1. The local list refers to the
    ''' caller's list object, so folders added to it in a full scan stay with the caller.
    ''' </summary>
    Friend Function MakeAircraftList(ByRef listACFolders_ As List(Of String), ByVal fFSVer As Integer, ByRef listAC As List(Of ACFileItem)) As String
        Dim listDupesTRIM As New List(Of String)
        Dim acfi As ACFileItem
        Dim i As Integer
        Dim listACFolders As New List(Of String)
        Dim listAcCfg As New List(Of String)
        Dim listAircraftTITLE As New List(Of String)
        Dim listAircraftCall As New List(Of String)

        If listACFolders_ IsNot Nothing Then listACFolders = listACFolders_ 'Caller provided list
        Dim nCruiseSpeed As Integer
        Dim sErrMsg As String = ""

        listAC.Clear()  'Clear the previous files.

        'If no folders passed, scan all
        If listACFolders.Count = 0 Then
            'Verify FS version is selected (0 = FS9, 1 = FSX)
            If fFSVer = 0 Or fFSVer = 1 Then
                'Check if that version is installed
                If (fFSVer = 0 And Common.sPath_FS9 <> "") Or (fFSVer = 1 And Common.sPath_FSX <> "") Then
                    Call AircraftCfg.GetAllAircraftFolders(listACFolders, True, False, fFSVer)
                Else
                    sErrMsg = Common.MakeFSVerString(fFSVer) & " does not appear to be installed on this computer."
                End If
            Else
                sErrMsg = "No Target FS version selected"
            End If
        End If

        'Now collect the definitions
        If sErrMsg = "" Then
            For Each sACFolder_ As String In listACFolders
                ' Folders without a readable aircraft config are skipped but still advance the
                ' progress bar.
                If AircraftCfg.GetAircraftCfgByPath(sACFolder_, listAcCfg) AndAlso AircraftCfg.IsAircraft(listAcCfg) Then
                    nCruiseSpeed = AircraftCfg.GetCruiseSpeed(listAcCfg)
                    listAircraftTITLE.Clear()
                    AircraftCfg.GetAITitles(listAcCfg, listAircraftTITLE)
                    For i = 0 To listAircraftTITLE.Count - 1
                        acfi = New ACFileItem
                        acfi.Title = listAircraftTITLE.Item(i).Trim
                        acfi.Cruise = nCruiseSpeed
                        acfi.Folder = sACFolder_
                        listAC.Add(acfi)
                    Next
                End If
                ProgressBar.IncProgressBar_1(1)
                ' An abort keeps the partial results and still returns "".
                If Common.bAbort Then Exit For
            Next
        End If

        Return sErrMsg
    End Function

    ''' <summary>
    ''' Returns the first case-insensitive title match. When no title matches, it returns a new
    ''' empty item rather than Nothing.
    ''' </summary>
    Friend Function GetACFileItem(ByVal sTitle As String, ByRef listAC As List(Of ACFileItem)) As ACFileItem
        Dim i As Integer
        Dim acfi As ACFileItem

        For i = 0 To listAC.Count - 1
            acfi = listAC(i)
            If sTitle.Equals(acfi.Title, StringComparison.OrdinalIgnoreCase) Then Return acfi
        Next
        Return New ACFileItem
    End Function

#End Region

#Region "rb FS9, FSX, Select - common routine to Add/Replace in listbox with latest selection"

    Private Sub rbVer_CheckedChanged(sender As Object, e As EventArgs) Handles rbFS9.CheckedChanged, rbFSX.CheckedChanged
        Dim sErrMsg As String

        ' Skipped when neither version button is checked (Select has taken over), so only
        ' EnableControls runs.
        If rbFS9.Checked Or rbFSX.Checked Then
            'Changing selections - clear any previous work
            lbAC.Items.Clear()
            listACFolders.Clear()
            sErrMsg = MakeAircraftList(listACFolders, Common.MakeFSVerFlag(rbFS9, rbFSX), listAircraft)

            If sErrMsg <> "" Then
                ' Suggests Select only when that option is available.
                If rbSelect.Enabled Then sErrMsg &= " Please use the ""Select"" feature."
                MsgBox(sErrMsg)
            Else
                ShowACInList()
            End If
        End If
        EnableControls()
    End Sub

    ''' <summary>
    ''' Tree folders are offered only if IsAircraftFolder accepts them. The checked ones are scanned
    ''' with the target version, not with a version button.
    ''' </summary>
    Private Sub rbSelect_CheckedChanged(sender As Object, e As EventArgs) Handles rbSelect.CheckedChanged

        If rbSelect.Checked Then

            'Changing selections - clear any previous work
            lbAC.Items.Clear()
            listACFolders.Clear()
            listAircraft.Clear()

            TreeView.Initialize()
            TreeView.bTree_Path = True
            TreeView.bCheckboxes = True
            TreeView.bFolders = True
            TreeView.sTitle = "Select Aircraft Folders"
            TreeView.sBtnGo = "Continue"
            TreeView.pQualify_Dir = AddressOf AircraftCfg.IsAircraftFolder
            TreeView.ShowTree()

            ' The tree dialog has closed by now, so listSelected holds the final picks.
            listACFolders.AddRange(TreeView.listSelected)
            ' The picked folders are scanned at once, as All FS9/FSX are; Scan Folders is hidden
            ' when the form is opened for the traffic-file tools.
            If listACFolders.Count > 0 Then MakeAircraftList(listACFolders, Common.fTargetFSVer, listAircraft)

            ShowACInList()

            EnableControls()
        End If
    End Sub

    ''' <summary>
    ''' Rescans the current folder list.
    ''' </summary>
    Private Sub btnScan_Click(sender As Object, e As EventArgs) Handles btnScan.Click

        ' Scans the folders picked with Select into the aircraft list.
        MakeAircraftList(listACFolders, Common.fTargetFSVer, listAircraft)
        ShowACInList()
        EnableControls()
    End Sub

    ''' <summary>
    ''' Refills the listbox from listAircraft and then drops case-insensitive duplicate titles. With
    ''' bShowOnlyUnused set, a title is listed only if its lookup in Common.listAC_Main gives RefNo
    ''' -1.
    ''' </summary>
    Private Sub ShowACInList()
        Dim listDupesTRIM As New List(Of String)
        Dim j As Integer
        Dim sTitle As String

        lbAC.Items.Clear()
        If listAircraft.Count > 0 Then
            lbAC.BeginUpdate()
            For j = 0 To listAircraft.Count - 1
                sTitle = listAircraft(j).Title
                If Not bShowOnlyUnused Or listAC.GetACListItem_Title(Common.listAC_Main, sTitle).RefNo = -1 Then lbAC.Items.Add(sTitle)
            Next

            ' Sorting is switched on only to bring equal titles together. Turning it off
            ' afterwards keeps the sorted order but lets Up/Down inserts stay where they are
            ' placed.
            lbAC.Sorted = True
            If lbAC.Items.Count > 1 Then
                ' Walks backwards so removing item j leaves the unchecked lower indices valid,
                ' e.g. "B737" at 4 and "b737" at 5 removes index 5 and records the title once.
                For j = lbAC.Items.Count - 1 To 1 Step -1
                    sTitle = lbAC.Items(j).ToString
                    If sTitle.Equals(lbAC.Items(j - 1).ToString, StringComparison.OrdinalIgnoreCase) Then
                        Utilities.MakeUniqueList_Str(listDupesTRIM, sTitle)
                        lbAC.Items.RemoveAt(j)
                    End If
                Next
                'Show a messagebox of all duplicated items.
                If listDupesTRIM.Count > 0 Then
                    MsgBox("The following aircraft are duplicated in the selected folders: " & Utilities.UniqueListMsg(listDupesTRIM, True) & vbCrLf & vbCrLf &
                           "The first-encountered has been saved/used.")
                End If
            End If
            lbAC.Sorted = False
            lbAC.EndUpdate()
        End If

    End Sub

#End Region

#Region "Move up and down, Delete, and Save to main form"

    ''' <summary>
    ''' Swaps by removing the item and re-inserting it one place up or down. The button is enabled
    ''' only when that neighbour exists, so the index stays in range.
    ''' </summary>
    Private Sub btnUpDn_Click(sender As Object, e As EventArgs) Handles btnUp.Click, btnDn.Click
        Dim nIdx As Integer
        Dim sTitle As String

        nIdx = lbAC.SelectedIndex
        sTitle = lbAC.Items.Item(nIdx).ToString
        lbAC.Items.RemoveAt(nIdx)

        If sender Is btnUp Then
            nIdx -= 1
        Else
            nIdx += 1
        End If
        lbAC.Items.Insert(nIdx, sTitle)
        lbAC.SelectedIndex = nIdx

        EnableControls()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim nTotSelected As Integer
        Dim j As Integer
        Dim nSelect As ListBox.SelectedIndexCollection

        nSelect = lbAC.SelectedIndices
        nTotSelected = nSelect.Count
        If nTotSelected > 0 Then
            ' Removes from the highest selected index down, e.g. selected 2 and 5 removes 5 first,
            ' so index 2 still points at the right item.
            For j = nTotSelected - 1 To 0 Step -1
                lbAC.Items.RemoveAt(nSelect.Item(j))
            Next
            EnableControls()
        End If

    End Sub

    ''' <summary>
    ''' Shared by Save, Use All and double-click. A double-click acts only in single-select mode.
    ''' Use All returns every listed item, while the other paths return only the selected ones, both
    ''' in displayed order. The starting Ref. No. is stored in Common.nRefNo_Start.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click, btnSaveAll.Click, lbAC.DoubleClick
        Dim i As Integer

        'Double click on listbox
        If Not (sender Is lbAC) Or lbAC.SelectionMode = SelectionMode.One Then
            Common.nRefNo_Start = Utilities.MakeInt(tbRefNo.Text, "Ref. No. field")
            listAcs.Clear()

            For i = 0 To lbAC.Items.Count - 1
                If sender Is btnSaveAll OrElse lbAC.SelectedIndices.Contains(i) Then
                    listAcs.Add(GetACFileItem(lbAC.Items.Item(i).ToString, listAircraft))
                End If
            Next
            Me.Close()  'Rest taken care of back on parent form after closing.
        End If

    End Sub

    Private Sub lbAC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbAC.SelectedIndexChanged
        EnableControls()
    End Sub

    ''' <summary>
    ''' Runs on LostFocus. Val gives 0 for non-numeric text, which fails the first test. The upper
    ''' bound keeps start plus item count at or below 65535, e.g. 10 items allows at most 65525.
    ''' </summary>
    Private Sub tbRefNo_TextChanged(sender As Object, e As EventArgs) Handles tbRefNo.LostFocus
        Dim sMsg As String = "Starting Ref.No. must be "
        Dim bError As Boolean = False

        If Val(tbRefNo.Text) < 1 Then
            MsgBox(sMsg & "a positive number")
            bError = True
        ElseIf Val(tbRefNo.Text) > 65535 - lbAC.Items.Count Then
            MsgBox(sMsg & "less than 65535 - the number of items to be included")
            bError = True
        End If
        If bError Then tbRefNo.Focus()
    End Sub

#End Region

End Class
