''' <summary>
''' A modal dialog in which the user picks a subset of aircraft or airports and then trims the
''' global flight plan, aircraft and airport lists to match it. Choosing aircraft or airports
''' (rbAC/rbAP) builds a working copy from the main lists, or a saved subset file loads one.
''' DisplayList shows that copy in the listbox, or in a checkbox tree for airports ordered by
''' country. GetSelected copies the user's picks into each entry's Selected flag, and Save and
''' Continue read those flags. bDisplayed must be False before DisplayList will redraw. bSelected
''' passes state between the tree callbacks, so the list must be filled before DisplayList runs.
''' </summary>
Public Class Subset

    '----------------------------------------------------------
    Private Const TEMPLATE_AIRCRAFTLIST As String = "AircraftList"
    Private Const TEMPLATE_AIRPORTLIST As String = "AirportList"

    ''' <summary>
    ''' bDisplayed gates DisplayList, which redraws only while it is False, so every path that
    ''' changes the list or its order resets it first. bSelected holds the Selected flag of the
    ''' airport most recently fetched by GetAirportData, for SetAirportSelected to read; NodeChecked
    ''' and GetSelected also set it.
    ''' </summary>
    Private bSelected As Boolean, bDisplayed As Boolean

    ''' <summary>
    ''' Working copies of the airport and aircraft lists, each entry carrying a Selected flag. Only
    ''' the list matching the checked radio button is in use at any time.
    ''' </summary>
    Private listAP As New List(Of APList_Sel)
    Private listAC As New List(Of ACList_Sel)

    '--------------------------------------------------------------
    Public Shared Sub Open()

        ' ShowDialog blocks until the form closes, so the form is disposed only after all its
        ' work, including any trimming done by Continue, has finished.
        Dim form As New Subset()
        form.ShowDialog()
        form.Dispose()
        form = Nothing
    End Sub

    '--------------------------------------------------------------
    Private Sub Subset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        EnableControls()
    End Sub

    '--------------------------------------------------------------
    Private Sub EnableControls()

        ' Enabling rules: the aircraft-type checkboxes work only in aircraft mode, Continue needs
        ' both a list type and an Include/Exclude mode, and Save also needs a highlighted listbox
        ' row.
        Dim bChoice As Boolean, bMaxed As Boolean, bSel As Boolean

        bChoice = rbAC.Checked
        lblAC.Enabled = bChoice
        chkAC_Airline.Enabled = bChoice
        chkAC_GA.Enabled = bChoice
        chkAC_Military.Enabled = bChoice
        chkAC_Cargo.Enabled = bChoice

        bChoice = (rbAC.Checked Or rbAP.Checked)
        btnBase.Enabled = bChoice
        btnUseSaved.Enabled = bChoice

        bChoice = (rbAC.Checked Or rbAP.Checked)
        lblOrderBy.Enabled = bChoice
        rbOrderBy_1.Enabled = bChoice
        rbOrderBy_2.Enabled = bChoice
        btnContinue.Enabled = (bChoice AndAlso (rbInc.Checked Or rbExc.Checked))

        btnSave.Enabled = (bChoice AndAlso (lbSubset.SelectedIndex >= 0))

    End Sub

    '--------------------------------------------------------------
    Private Sub ClearList()

        ' Clears only the list for the current mode, and the other list keeps its entries. When
        ' neither radio button is checked, the Else branch clears the airport list.
        If rbAC.Checked Then
            listAC.Clear()
        Else
            listAP.Clear()
        End If

    End Sub

    '--------------------------------------------------------------
    Private Sub ChooseACorAP(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAC.CheckedChanged, rbAP.CheckedChanged, btnBase.Click

        ' CheckedChanged also fires for the radio button being unchecked; that event is ignored
        ' so a switch between aircraft and airports rebuilds the list once.
        If TypeOf sender Is RadioButton AndAlso Not DirectCast(sender, RadioButton).Checked Then Exit Sub
        ' Runs when either radio button becomes checked or when btnBase is clicked. It always
        ' rebuilds from the main lists, so a loaded subset and any earlier selections are
        ' discarded.
        MakeBaseList()
        DisplayList()
        EnableControls()

    End Sub

    '--------------------------------------------------------------
    Private Sub rbOrderBy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOrderBy_1.Click, rbOrderBy_2.Click

        ' These are Click handlers, so they fire only for the clicked button. The list is
        ' re-sorted only when that button ended up checked, and bDisplayed is reset so that
        ' DisplayList actually redraws.
        If (sender Is rbOrderBy_1 And rbOrderBy_1.Checked) Or (sender Is rbOrderBy_2 And rbOrderBy_2.Checked) Then

            bDisplayed = False
            DisplayList()

        End If

    End Sub

    '--------------------------------------------------------------
    Private Sub MakeBaseList()

        Dim actype As ACList_Sel, aptype As APList_Sel
        Dim i As Int32
        Dim aplist() As String

        ' Clearing first makes a rebuild replace the list instead of appending a second copy of
        ' every entry.
        ClearList()

        If rbAC.Checked Then

            For i = 0 To listAC_Main.Count - 1
                actype = New ACList_Sel
                actype.RefNo = listAC_Main(i).RefNo
                actype.Cruise = listAC_Main(i).Cruise
                actype.Title = listAC_Main(i).Title
                listAC.Add(actype)
            Next

            rbOrderBy_1.Text = "Ref. No."
            rbOrderBy_2.Text = "Title"

            ' A Title ordering chosen earlier survives a rebuild; otherwise ordering falls back to
            ' reference number.
            If Not rbOrderBy_2.Checked Then rbOrderBy_1.Checked = True

        ElseIf rbAP.Checked Then

            For i = 0 To listAP_Main.Count - 1
                aptype = New APList_Sel
                ' The airport array returned by GetAirportData_ICAO uses the layout listed in
                ' GetAirportData: 0 country, 1 region, 2 city, 3 name, 9 ICAO, 10 IATA. Airports
                ' whose ICAO slot comes back empty are skipped, so listAP can be shorter than
                ' listAP_Main.
                aptype.ICAO = AIFP2.listAP.GetAPListItem_Index(listAP_Main, i).ICAO
                aplist = listAirport.GetAirportData_ICAO(aptype.ICAO)
                'Note: aplist(9) has ICAO; aplist(10) has IATA
                If aplist(9) <> "" Then
                    aptype.IATA = aplist(10)
                    aptype.Name = aplist(3)
                    aptype.City = aplist(2)
                    aptype.Region = aplist(1)
                    aptype.Country = aplist(0)
                    listAP.Add(aptype)
                End If
            Next

            rbOrderBy_1.Text = "ICAO"
            rbOrderBy_2.Text = "Country"

            ' Large airport lists default to country ordering, which uses the tree view. With 150
            ' airports rbOrderBy_2 becomes checked; with 80 it is cleared and rbOrderBy_1 is
            ' checked. This overrides the user's earlier ordering choice on every airport rebuild.
            rbOrderBy_2.Checked = (listAP_Main.Count > 100)
            If Not rbOrderBy_2.Checked Then rbOrderBy_1.Checked = True

        End If

        ' Forces the next DisplayList call to repopulate from the freshly built list.
        bDisplayed = False

    End Sub

    '--------------------------------------------------------------
    Private Sub DisplayList()

        Dim i As Int32, j As Int32, DisplayIndex As Int32, nPadLen As Int32
        Dim aptype As New APList_Sel, actype As New ACList_Sel
        Dim sdisp As String, spad As String
        Dim aplist() As String

        ' DisplayList acts only while bDisplayed is False. Callers reset the flag whenever the
        ' list or ordering changed.
        If Not bDisplayed Then

            lbSubset.Items.Clear()

            ' Aircraft in either ordering and airports in ICAO ordering go to the listbox.
            ' Airports in country ordering go through the tree dialog as well.
            If (rbAC.Checked Or rbOrderBy_1.Checked) Then

                If rbAC.Checked Then
                    If rbOrderBy_1.Checked Then
                        listAC.Sort(New Compare_Sel_RefNo)
                        For i = 0 To listAC.Count - 1
                            actype = listAC.Item(i)
                            sdisp = actype.RefNo.ToString()
                            j = sdisp.Length
                            ' Pads the reference number with two spaces per digit it lacks
                            ' compared with nHighestACRefNo. For example, a highest ref of 1234 (4
                            ' digits) and ref 7 (j = 1) give nPadLen = 3 and a width of 3 + 3 + 1
                            ' = 7, so six spaces precede the 7. GetSelected later trims this and
                            ' reads the leading number back.
                            nPadLen = nHighestACRefNo.ToString.Length - j
                            If nPadLen > 0 Then
                                sdisp = sdisp.PadLeft(nPadLen + nPadLen + j, " "c)
                            End If
                            sdisp = sdisp & " - " & actype.Title & " (" & actype.Cruise.ToString & " kts)"
                            DisplayIndex = lbSubset.Items.Add(sdisp)
                            ' Restores highlighting from each entry's Selected flag, so a loaded
                            ' file or an earlier pick stays visible after a redraw.
                            If actype.Selected Then lbSubset.SelectedIndex = DisplayIndex
                        Next
                    Else
                        listAC.Sort(New Compare_Sel_Title)
                        For i = 0 To listAC.Count - 1
                            actype = listAC.Item(i)
                            ' In Title ordering the reference number is embedded after the "(AC#"
                            ' marker, which GetSelected searches for to map the row back to its
                            ' entry.
                            sdisp = actype.Title & " (AC#" & actype.RefNo.ToString() & " - " & actype.Cruise.ToString & " kts)"
                            DisplayIndex = lbSubset.Items.Add(sdisp)
                            If actype.Selected Then lbSubset.SelectedIndex = DisplayIndex
                        Next
                    End If
                Else
                    If rbOrderBy_1.Checked Then
                        listAP.Sort(New Compare_Sel_ICAO)
                        For i = 0 To listAP.Count - 1
                            aptype = listAP.Item(i)
                            ' With bUseIATA set, the IATA code is shown. Airports without one fall
                            ' back to their ICAO code prefixed with "*". GetSelected maps the
                            ' label back to an ICAO code through listAirport.GetAirportICAO.
                            If bUseIATA Then
                                If aptype.IATA <> "" Then
                                    sdisp = aptype.IATA
                                Else
                                    sdisp = "*" & aptype.ICAO
                                End If
                            Else
                                sdisp = aptype.ICAO
                            End If
                            If aptype.City <> "" Then sdisp = sdisp & " (" & aptype.City & ")"
                            DisplayIndex = lbSubset.Items.Add(sdisp)
                            If aptype.Selected Then lbSubset.SelectedIndex = DisplayIndex
                        Next
                    End If
                End If

            Else

                ' The tree reads listAP by index through GetAirportData, and NodeChecked reports
                ' indices into the same list. Both therefore refer to this Compare_Sel_Location
                ' order.
                listAP.Sort(New Compare_Sel_Location)

                ' Resets bSelected so the tree callbacks start with no airport fetched.
                InitTreeData()
                TreeView.Initialize()
                TreeView.bTree_Airport = True
                TreeView.sTitle = "Airport Subset"
                TreeView.sInstructions = "Please check the airports of interest"
                TreeView.sBtnGo = "Continue"
                TreeView.bCheckboxes = True
                ' The tree pulls airports through GetAirportData, asks SetAirportSelected for each
                ' airport's node marker and reports checked nodes through NodeChecked, which sets
                ' Selected in listAP.
                TreeView.pCheckedNode_AP = AddressOf NodeChecked
                TreeView.pGetAirportData = AddressOf GetAirportData
                TreeView.pAirportNameNodeText = AddressOf SetAirportSelected
                TreeView.ShowTree()

                ' The listbox is also filled in country order. Rows whose Selected flag is set are
                ' highlighted, which also enables Save.
                For i = 0 To listAP.Count - 1
                    aptype = listAP.Item(i)
                    sdisp = aptype.Country
                    If aptype.Region <> "" Then sdisp = sdisp & " - " & aptype.Region
                    sdisp = sdisp & " - " & aptype.City & " - " & aptype.ICAO
                    If aptype.IATA <> "" Then sdisp = sdisp & "/" & aptype.IATA
                    DisplayIndex = lbSubset.Items.Add(sdisp)
                    If aptype.Selected Then lbSubset.SelectedIndex = DisplayIndex
                Next

            End If

            ' Re-evaluates the buttons, because redrawing changed the listbox selection.
            EnableControls()

        End If

    End Sub

    '--------------------------------------------------------------
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim actype As New ACList_Sel, aptype As New APList_Sel, nList As Int32
        Dim alltext As New List(Of String), ClassName As String, savefile As String

        ' Save requires a highlighted row. GetSelected then rewrites the Selected flags from the
        ' listbox, so only highlighted rows are written in listbox modes. Aircraft lines are
        ' "RefNo|Title|Cruise" and airport lines are "ICAO|IATA|Name|City|Region|Country", the
        ' field order that btnUseSaved_Click parses.
        If lbSubset.SelectedIndex >= 0 Then

            If rbAC.Checked Then
                ClassName = TEMPLATE_AIRCRAFTLIST
                nList = listAC.Count
            Else
                ClassName = TEMPLATE_AIRPORTLIST
                nList = listAP.Count
            End If

            If nList > 0 Then
                ' An empty name means the dialog was cancelled, and nothing is written.
                savefile = GetFileForSave(Application.StartupPath, False, "", ClassName, "txt", True, Nothing, "Specify Name for Subset List File")
                If savefile <> "" Then
                    GetSelected()
                    If rbAC.Checked Then
                        For L As Int32 = 0 To listAC.Count - 1
                            If listAC(L).Selected Then
                                actype = listAC(L)
                                alltext.Add(actype.RefNo.ToString & "|" & actype.Title & "|" & actype.Cruise.ToString)
                            End If
                        Next
                    Else
                        For L As Int32 = 0 To listAP.Count - 1
                            If listAP(L).Selected Then
                                aptype = listAP(L)
                                alltext.Add(aptype.ICAO & "|" & aptype.IATA & "|" & aptype.Name & "|" & aptype.City & "|" & aptype.Region & "|" & aptype.Country)
                            End If
                        Next
                    End If
                    WriteTextFile_List(savefile, alltext)
                End If
            End If

        Else
            MsgBox("No items selected in list.")

        End If

    End Sub

    '--------------------------------------------------------------
    Private Sub btnUseSaved_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUseSaved.Click

        Dim actype As ACList_Sel, aptype As APList_Sel
        Dim infile As String, linein As String, ClassName As String
        Dim alltext As New List(Of String), firstchars() As String

        ClassName = If(rbAC.Checked, TEMPLATE_AIRCRAFTLIST, TEMPLATE_AIRPORTLIST)

        infile = GetFileToOpen(Application.StartupPath, False, ClassName, "txt", "Select Subset List File")
        If infile <> "" Then

            Dim invalid As Boolean = False
            ' A loaded file replaces the list for the current mode, and every loaded entry is
            ' marked Selected.
            ClearList()
            ReadTextFile_List(infile, alltext)
            For Each linein In alltext
                firstchars = Split(linein, "|")
                If rbAC.Checked Then
                    actype = New ACList_Sel
                    actype.RefNo = MakeInt(firstchars(0), "Subset List File Aircraft Ref. No.")
                    ' Aircraft lines must split into exactly three fields (upper bound 2) with a
                    ' reference from 0 to 65535. "12|Title|250" is accepted, but "12|Title" and a
                    ' title containing "|" are rejected. The reference is parsed before the field
                    ' count is checked, which works because Split always yields at least one
                    ' element.
                    invalid = ((firstchars.GetUpperBound(0) <> 2) Or (actype.RefNo < 0) Or (actype.RefNo > 65535))
                    If invalid Then Exit For
                    actype.Title = firstchars(1)
                    actype.Cruise = MakeInt(firstchars(2), "Subset List File Cruise Speed")
                    ' A cruise speed of zero or less marks the file invalid.
                    invalid = (actype.Cruise <= 0)
                    If invalid Then Exit For
                    actype.Selected = True
                    listAC.Add(actype)
                Else
                    ' Airport lines need exactly six fields. Their contents are taken as they are,
                    ' without further checks.
                    invalid = (firstchars.GetUpperBound(0) <> 5)
                    If invalid Then Exit For
                    aptype = New APList_Sel
                    aptype.ICAO = firstchars(0)
                    aptype.IATA = firstchars(1)
                    aptype.Name = firstchars(2)
                    aptype.City = firstchars(3)
                    aptype.Region = firstchars(4)
                    aptype.Country = firstchars(5)
                    aptype.Selected = True
                    listAP.Add(aptype)
                End If
            Next

            ' The first invalid line stops loading. Everything read so far is discarded and both
            ' radio buttons are unchecked, so the user must choose a mode again. ChooseACorAP
            ' ignores these unchecking events, so nothing is rebuilt.
            If invalid Then

                If rbAC.Checked Then ClassName = "aircraft" Else ClassName = "airport"
                MsgBox("Selected file does not appear to be a valid " & ClassName & " selection list")

                ClearList()
                lbSubset.Items.Clear()
                rbAC.Checked = False
                rbAP.Checked = False

            Else
                bDisplayed = False
                ' For a valid file, the display highlights every loaded entry, since all were
                ' marked Selected.
                DisplayList()
            End If

            EnableControls()

        End If

    End Sub

    '--------------------------------------------------------------
    Private Sub ItemSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbSubset.Click

        ' Clicking a row only refreshes button states. Selected flags are collected later by
        ' GetSelected.
        EnableControls()

    End Sub

    '----------------------------------------------------------------
    Private Function GetAirportData(ByRef sReturn() As String, ByRef nIndex As Int32, ByRef bNext As Boolean) As Boolean
        'Returns data for the airport at the given index in listAP.  As part of this, it also
        'increments the airport index when bNext is set.

        '0=nCountry, 1=sRegion, 2=sCity, 3=sName, 4=nElev, 5=dLat, 6=dLon, 7=nMagVar, 8=bCloud, 9=sICAO, 10=sIATA
        If nIndex < (listAP.Count - 1) OrElse (Not bNext AndAlso nIndex < listAP.Count) Then

            ' Index protocol: with bNext, nIndex is advanced before reading, so the call succeeds
            ' only when nIndex + 1 is still in range; without bNext, nIndex itself is read. With 3
            ' airports, nIndex 1 plus bNext reads entry 2, nIndex 2 plus bNext returns False, and
            ' nIndex 2 without bNext reads entry 2. Slots 4 to 8 of sReturn are not written.
            If bNext Then nIndex = nIndex + 1

            sReturn(0) = listAP(nIndex).Country
            sReturn(1) = listAP(nIndex).Region
            sReturn(2) = listAP(nIndex).City
            sReturn(3) = listAP(nIndex).Name
            sReturn(9) = listAP(nIndex).ICAO
            sReturn(10) = listAP(nIndex).IATA
            ' Keeps this airport's flag for SetAirportSelected, which the tree is expected to call
            ' after fetching the same airport. A failed fetch clears the flag.
            bSelected = listAP(nIndex).Selected

            GetAirportData = True

        Else
            bSelected = False
            GetAirportData = False
        End If

    End Function

    '--------------------------------------------------------------
    Private Function SetAirportSelected(ByRef aplist() As String) As String

        ' Marks the node text with "!" when the airport last fetched by GetAirportData is
        ' selected. The aplist argument is not used.
        SetAirportSelected = If(bSelected, "!", "")

    End Function

    '--------------------------------------------------------------
    Private Sub InitTreeData()

        ' The tree callbacks start from no airport fetched.
        bSelected = False

    End Sub

    '--------------------------------------------------------------
    Private Sub NodeChecked(ByVal nIndex As Int32)

        ' nIndex refers to listAP in its current sorted order. Out-of-range indices are ignored,
        ' and this only ever sets Selected, never clears it.
        If nIndex < listAP.Count Then
            listAP(nIndex).Selected = True
            bSelected = True
        End If

    End Sub

    '--------------------------------------------------------------
    Private Sub GetSelected()

        Dim items As ListBox.SelectedIndexCollection, nItem As Int32
        Dim slabel As String, nRef As UInt32, sICAO As String

        ' Only listbox modes are read here. In country/tree mode the Selected flags set through
        ' NodeChecked are left untouched.
        If rbAC.Checked Or rbOrderBy_1.Checked Then

            items = lbSubset.SelectedIndices
            ' With no highlighted rows, the method returns before clearing any flags, so Selected
            ' values from a loaded file or an earlier pass remain.
            If items.Count = 0 Then Return

            If rbAC.Checked Then
                For L As Int32 = 0 To listAC.Count - 1
                    listAC(L).Selected = False
                Next
                For I As Int32 = 0 To items.Count - 1
                    slabel = lbSubset.Items.Item(items(I)).ToString
                    If rbOrderBy_1.Checked Then
                        ' Ref-ordered rows start with the padded number, and Val reads that
                        ' leading number, stopping at the " - " separator. For example, "   7 - X
                        ' (250 kts)" gives 7.
                        nRef = CUInt(Val(slabel.Trim))
                    Else
                        ' Appending "(AC#" keeps Substring in range even if the marker is absent,
                        ' because IndexOf then returns -1 and the start becomes 3. Val then reads
                        ' the digits after the marker, so "Title (AC#12 - 250 kts)" gives 12.
                        nRef = CUInt(Val((slabel & "(AC#").Substring(slabel.IndexOf("(AC#", StringComparison.OrdinalIgnoreCase) + 4)))
                    End If
                    ' Only the first entry with a matching reference is marked.
                    For L As Int32 = 0 To listAC.Count - 1
                        If listAC(L).RefNo = nRef Then
                            listAC(L).Selected = True
                            bSelected = True
                            Exit For
                        End If
                    Next
                Next
            Else
                For L As Int32 = 0 To listAP.Count - 1
                    listAP(L).Selected = False
                Next
                For I As Int32 = 0 To items.Count - 1
                    ' The ICAO match is case-insensitive, and only the first matching entry is
                    ' marked.
                    sICAO = listAirport.GetAirportICAO(lbSubset.Items.Item(items(I)).ToString)
                    For L As Int32 = 0 To listAP.Count - 1
                        If listAP(L).ICAO.Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then
                            listAP(L).Selected = True
                            bSelected = True
                            Exit For
                        End If
                    Next
                Next
            End If

        End If

    End Sub

    '----------------------------------------------------------------
    Private Sub rbMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInc.CheckedChanged, rbExc.CheckedChanged

        ' The Include/Exclude choice only decides whether Continue is enabled here.
        ' btnContinue_Click reads it directly.
        EnableControls()

    End Sub

    '----------------------------------------------------------------
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click

        Dim bDeleteFP As Boolean, bDeleteUnusedAC As Boolean, bDeleteComments As Boolean
        Dim bListAisles As Boolean, bUseThisFP As Boolean, bFPListChanged As Boolean
        Dim nRemove As Int32, i As Int32, k As Int32, nSearch As Int32, nFound As Int32, n As Int32, m As Int32
        Dim nHighLeg As Int32, nNextLegToSearch As Int32, nNumLegs As Int32, nOutOf As Int32, nNext As Int32
        Dim sICAO As String, sSearchStr As String, sSearchResult As String, sMode As String
        Dim fplist As New ListFP.FPListItem
        Dim al_fp As New List(Of String)
        Dim apListStr As New List(Of String)
        Dim acListInt As List(Of Integer), apinFPlegs As List(Of Integer)
        Dim aplist() As String

        acListInt = New List(Of Integer)
        apinFPlegs = New List(Of Integer)
        ' Refreshes the Selected flags from the listbox before the selected keys are collected.
        GetSelected()

        bUseThisFP = False
        If rbAC.Checked Then
            For L As Int32 = 0 To listAC.Count - 1
                If listAC(L).Selected Then
                    ' The aircraft references and ICAO codes gathered here are later searched with
                    ' BinarySearch, which relies on these lists being in sorted order.
                    MakeUniqueList_Int(acListInt, listAC(L).RefNo)
                    bUseThisFP = True
                End If
            Next
            sSearchStr = "using aircraft reference numbers: " & UniqueListMsg(acListInt, False)
        Else
            For L As Int32 = 0 To listAP.Count - 1
                If listAP(L).Selected Then
                    MakeUniqueList_Str(apListStr, listAP(L).ICAO)
                    bUseThisFP = True
                End If
            Next
            sSearchStr = "originating at or departing from specified airports: " & UniqueListMsg(apListStr, False)
        End If

        ' bUseThisFP is True when at least one entry was selected. Otherwise the user is asked
        ' whether to simply close the dialog.
        If bUseThisFP Then

            sSearchResult = "flight plans "
            ' Confirmation wording by mode: Include gives "only flight plans ... remain in".
            ' Exclude with aircraft gives "flight plans ... be removed from". Exclude with
            ' airports gives "legs ... be removed from flight plans in".
            If rbInc.Checked Then
                sSearchResult = "only " & sSearchResult
                sMode = "remain in"
            Else
                sMode = "be removed from"
                If rbAP.Checked Then
                    sSearchResult = "legs "
                    sMode = sMode & " flight plans in"
                End If
            End If
            ' Cancelling here returns with all lists unchanged and the dialog still open.
            If MsgBox("Please confirm that " & sSearchResult & sSearchStr & " are to " & sMode & " the Flight Plan List.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub

            bDeleteUnusedAC = (MsgBox("Delete unused aircraft from Aircraft List?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
            bDeleteComments = (MsgBox("Delete comments?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
            NewProgressBar_1(listFP_Main.Count, "Removing flight plans/legs from Flight Plan List", "FP file subset")

            ' Walks backwards because entries are deleted by index, and removing entry k does not
            ' shift the lower indices still to be visited.
            For k = listFP_Main.Count - 1 To 0 Step -1

                IncProgressBar_1(1)
                ' Aborting stops the loop. FPListChanged is still called, but the unused aircraft
                ' and airport cleanup is skipped.
                If bAbort Then Exit For

                fplist = listFP_Main(k)
                ' Entries with ACRefNo of zero or less are not flight plans. They are removed only
                ' when the user chose to delete comments.
                If fplist.ACRefNo > 0 Then
                    If rbAP.Checked Then
                        nHighLeg = fplist.Legs.Count()
                        ' Finds the first leg whose destination is a selected airport. A
                        ' BinarySearch miss still counts when the entry at its insertion point (-1
                        ' - nSearch) equals sICAO ignoring case. With 4 legs and a match at leg 2,
                        ' the loop exits with 2 < 4 and the plan matches; with no match it ends at
                        ' 4 and the plan does not.
                        For nNextLegToSearch = 0 To nHighLeg - 1
                            sICAO = fplist.Legs(nNextLegToSearch).Dest_ICAO
                            nSearch = apListStr.BinarySearch(sICAO, New AsciiCompare)
                            If nSearch >= 0 Then Exit For
                            If (-1 - nSearch < apListStr.Count) AndAlso apListStr(-1 - nSearch).Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then Exit For
                        Next
                        bListAisles = (nNextLegToSearch < nHighLeg)
                    Else
                        ' In aircraft mode, a plan matches when its aircraft reference is among
                        ' the selected references.
                        bListAisles = (acListInt.BinarySearch(fplist.ACRefNo) >= 0)
                    End If
                    ' The Xor acts on a plan that fails to match in Include mode or that matches
                    ' in Exclude mode. Include with a match and Exclude without one keep the plan
                    ' unchanged.
                    bDeleteFP = False
                    '"Inclusive" = lists flightplans that DO contain.
                    If rbInc.Checked Xor bListAisles Then
                        ' Exclude with airports removes legs instead of whole plans, starting from
                        ' the first matching leg found above.
                        If rbExc.Checked And rbAP.Checked Then
                            nSearch = nNextLegToSearch
                            ' nSearch is not advanced after a removal, because the following leg
                            ' shifts into the same index.
                            Do While nSearch <= (fplist.Legs.Count - 1)
                                sICAO = fplist.Legs(nSearch).Dest_ICAO
                                nFound = apListStr.BinarySearch(sICAO, New AsciiCompare)
                                If (nFound < 0) AndAlso (-1 - nFound < apListStr.Count) AndAlso apListStr(-1 - nFound).Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then nFound = -1 - nFound
                                If nFound >= 0 Then
                                    If nSearch < fplist.Legs.Count - 1 Then
                                        nNext = nSearch + 1
                                    Else
                                        nNext = 0
                                    End If
                                    ' The leg after a removed one inherits its departure time and
                                    ' the higher altitude; after the last leg, leg 0 is used.
                                    ' Duration is recomputed as its ArrTime minus the new DepTime.
                                    ' If the removed leg departed at 8 and the next leg arrives at
                                    ' 11, the next leg's duration becomes 3.
                                    If fplist.Legs(nSearch).Alt > fplist.Legs(nNext).Alt Then fplist.Legs(nNext).Alt = fplist.Legs(nSearch).Alt
                                    fplist.Legs(nNext).DepTime = fplist.Legs(nSearch).DepTime
                                    fplist.Legs(nNext).Duration = fplist.Legs(nNext).ArrTime - fplist.Legs(nNext).DepTime
                                    fplist.Legs.RemoveAt(nSearch)
                                Else : nSearch += 1
                                End If
                            Loop
                            ' A plan left with one leg or none is deleted. Otherwise the edited
                            ' plan is written back at index k.
                            If fplist.Legs.Count <= 1 Then
                                DeleteFPListItem_Index(listFP_Main, k, False)
                                bDeleteFP = True
                            Else
                                PutFPItemInList(listFP_Main, fplist, k, 0, False, False)
                            End If
                        Else
                            ' All other acting cases remove the whole plan.
                            DeleteFPListItem_Index(listFP_Main, k, False)
                            bDeleteFP = True
                        End If
                    End If
                    ' Only surviving plans feed apinFPlegs and al_fp through ListUsedACandAP.
                    ' These lists drive the aircraft and airport deletions after the loop.
                    If Not bDeleteFP Then ListUsedACandAP(fplist, apinFPlegs, al_fp, False)
                Else
                    If bDeleteComments Then DeleteFPListItem_Index(listFP_Main, k, False)
                End If

            Next k

            ' After the lists change, the current flight plan file name is cleared.
            FPEditor.FPListChanged(1, True, -1)
            sCurrentFPFile = ""

            If Not bAbort Then

                ' Unused aircraft are deleted only if surviving plans produced entries in
                ' apinFPlegs and the user agreed.
                If apinFPlegs.Count > 0 Then
                    If bDeleteUnusedAC Then
                        UpdateProgressBar_1(-1, -1, "Deleting unused aircraft")
                        AIFP2.listAC.DeleteACListItem_List(listAC_Main, apinFPlegs, False)
                        sCurrentACFile = ""
                    End If
                End If

                UpdateProgressBar_1(-1, -1, "Deleting unused airports")
                ' Walks the airport list backwards for safe deletion by index. In Include or
                ' aircraft mode, airports not found in al_fp are deleted. In Exclude mode,
                ' airports whose designator is in apListStr are deleted. Exclude with airports
                ' therefore keeps other unused airports.
                For n = listAP_Main.Count - 1 To 0 Step -1
                    sICAO = AIFP2.listAP.GetAPListItem_Index(listAP_Main, n).ICAO
                    m = al_fp.BinarySearch(sICAO, New AsciiCompare)
                    If (m < 0) AndAlso (-1 - m < al_fp.Count) AndAlso al_fp.Item(-1 - m).Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then m = -1 - m
                    If ((rbInc.Checked Or rbAC.Checked) AndAlso m < 0) Or (rbExc.Checked AndAlso (apListStr.BinarySearch(AIFP2.listAP.GetAPDes_Index(listAP_Main, n)) >= 0)) Then
                        AIFP2.listAP.DeleteAPListItem_Index(listAP_Main, n, False)
                    End If
                Next n
                FPEditor.APListChanged(1, True, -1)

            End If

            CloseProgressBar_1()

        ElseIf MsgBox("No items are selected.  Do you wish to exit?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Return
        End If
        ' The dialog closes after processing, or when the user agrees to leave with nothing
        ' selected.
        Me.Close()

    End Sub

    '----------------------------------------------------------------
    Private Sub chkAC_Type_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAC_Airline.CheckedChanged, chkAC_GA.CheckedChanged, chkAC_Cargo.CheckedChanged, chkAC_Military.CheckedChanged
        ' Clears the listbox selection, then scans the aircraft config folders. Each config title
        ' found in listAC is classified by atc_parking_types and atc_airline: MIL_ means military,
        ' then CARGO means cargo, then a non-empty airline means airline, and anything else is GA.
        ' Titles whose type box is checked get their row highlighted.
        Dim bSkip As Boolean
        Dim acCfg As New List(Of String), acTitles As New List(Of String), actFolders As New List(Of String)
        Dim sACCfgpaths As New List(Of String)
        Dim nSearch As Int32
        Dim sType As String = "", sSearch As String = "", sRef As String = ""

        lbSubset.SelectedIndex = -1
        AircraftCfg.GetAircraftTopFolders(fTargetFSVer, sACCfgpaths)

        ' When no aircraft top folders are known, the user may pick them in a folder tree.
        ' CheckACTopFolder decides which folders qualify.
        If sACCfgpaths.Count = 0 Then

            If MsgBox("Do you want to select the AI aircraft top folders?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                InitTreeData()
                TreeView.Initialize()
                TreeView.bTree_Path = True
                TreeView.bCheckboxes = True
                TreeView.bFolders = True
                TreeView.sTitle = "Select Aircraft Top Folders (i.e., the folders that hold the aircraft folders)"
                TreeView.sBtnGo = "Continue"
                TreeView.pQualify_Dir = AddressOf CheckACTopFolder
                TreeView.ShowTree()
                sACCfgpaths.AddRange(TreeView.listSelected)

            End If

        End If

        If sACCfgpaths.Count > 0 Then

            NewProgressBar_1(1, "", "AC Type subset")
            For Each sPath In sACCfgpaths

                AircraftCfg.GetAircraftFolders(sPath, actFolders, False)
                UpdateProgressBar_1(actFolders.Count, -1, "Scanning Aircraft in """ & sPath & """.")
                For Each ac In actFolders

                    If AircraftCfg.GetAircraftCfgByPath(ac, acCfg) Then
                        If AircraftCfg.GetAITitles(acCfg, acTitles) Then
                            For Each atitle In acTitles
                                ' Index i in listAC is used directly as the listbox row. This
                                ' holds because DisplayList adds rows in listAC order after
                                ' sorting it.
                                For i = 0 To listAC.Count - 1
                                    If listAC(i).Title.Equals(atitle, StringComparison.OrdinalIgnoreCase) Then
                                        bSkip = False
                                        sType = AircraftCfg.GetAIDataItem(acCfg, atitle, "atc_parking_types").ToUpper
                                        If sType.IndexOf("MIL_", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                            bSkip = chkAC_Military.Checked
                                        ElseIf sType.IndexOf("CARGO", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                            bSkip = chkAC_Cargo.Checked
                                        ElseIf AircraftCfg.GetAIDataItem(acCfg, atitle, "atc_airline") <> "" Then
                                            bSkip = chkAC_Airline.Checked
                                        Else
                                            bSkip = chkAC_GA.Checked
                                        End If
                                        If bSkip Then
                                            ' Setting SelectedIndex marks the row; Save and
                                            ' Continue later turn highlighted rows into Selected
                                            ' flags through GetSelected.
                                            lbSubset.SelectedIndex = i
                                        End If
                                        Exit For
                                    Else
                                        ' DoEvents keeps the progress bar responsive so the user
                                        ' can abort. bAbort is checked at every nesting level so
                                        ' all loops unwind.
                                        Application.DoEvents()
                                        If bAbort Then Exit For
                                    End If
                                Next i
                                Application.DoEvents()
                                If bAbort Then Exit For
                            Next atitle
                        End If
                    End If
                    IncProgressBar_1(1)
                    If bAbort Then Exit For
                Next ac
                If bAbort Then Exit For
            Next sPath
            CloseProgressBar_1()
        End If
    End Sub

    ''' <summary>
    ''' Returns the first non-zero IsAircraftFolder result among the immediate non-hidden,
    ''' non-system subfolders, or 0 if there is none. Any exception shows a message and returns -1.
    ''' </summary>
    Private Function CheckACTopFolder(ByRef sPath As String) As Int32
        Try
            For Each d In My.Computer.FileSystem.GetDirectories(sPath, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly)
                If (My.Computer.FileSystem.GetDirectoryInfo(d).Attributes And (IO.FileAttributes.Hidden Or IO.FileAttributes.System)) = 0 Then
                    Dim validcfg As Int32 = AircraftCfg.IsAircraftFolder(d)
                    If validcfg <> 0 Then Return validcfg
                End If
            Next
            Return 0
        Catch ex As Exception
            MsgBox("Unable to access aircraft folders." & vbCrLf & ex.Message)
            Return -1
        End Try
    End Function

End Class
