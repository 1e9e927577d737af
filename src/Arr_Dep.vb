Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

''' <summary>
''' Timetable window that lists every leg arriving at or departing the chosen airport, with one
''' entry per leg, filterable by day of week.
''' </summary>
Public Class Arr_Dep

#Region " Form code "

    ''' <summary>
    ''' The one open instance. Open reuses it, and Form_Closing clears it so the next Open builds a
    ''' new form.
    ''' </summary>
    Friend Shared frmArr_Dep As Arr_Dep = Nothing
    Friend Shared iFPIndex As Integer

    Private Const LB_SETTABSTOPS As Integer = 402

    <DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Shows the window without blocking, so the value returned is whatever iFPIndex holds right
    ''' after Show; Open itself sets it to -1. A form that already exists only has its airport list
    ''' refilled.
    ''' </summary>
    Friend Shared Function Open() As Integer
        iFPIndex = -1
        If frmArr_Dep Is Nothing Then
            frmArr_Dep = New Arr_Dep()
        Else
            frmArr_Dep.Timetable_Init()
        End If

        frmArr_Dep.Show()
        Return iFPIndex
    End Function

    Private Sub Arr_Dep_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'in order for the dates and times to line up nicely for all entries in a
        'listbox, use tabs
        Dim arrTabsArr() As Integer = {28, 50, 90, 165, 177, 189, 201, 213, 225, 237}  'points
        Dim arrTabsDep() As Integer = {25, 47, 87, 162, 174, 186, 198, 210, 222, 234}  'points

        'When using tab stops: 
        Dim pArrTabsArr() As Integer = arrTabsArr
        Dim pArrTabsDep() As Integer = arrTabsDep
        Dim iReturn As Integer
        ' The arrays are pinned so their address stays fixed while SendMessage reads them. wParam
        ' carries the number of stops.
        Dim hdlArrTabs As GCHandle = GCHandle.Alloc(pArrTabsArr, GCHandleType.Pinned)
        Dim ptrArrTabs As IntPtr = hdlArrTabs.AddrOfPinnedObject()
        Dim hdlDepTabs As GCHandle
        Dim ptrDepTabs As IntPtr

        'set listbox tabs
        iReturn = SendMessage(lbArrivals.Handle, LB_SETTABSTOPS, New System.IntPtr(pArrTabsArr.Length), ptrArrTabs)
        hdlDepTabs = GCHandle.Alloc(pArrTabsDep, GCHandleType.Pinned)
        ptrDepTabs = hdlDepTabs.AddrOfPinnedObject()
        ' Departure stops are a few units left of the arrival stops because the two listboxes
        ' differ slightly in width.
        iReturn = SendMessage(lbDepartures.Handle, LB_SETTABSTOPS, New System.IntPtr(pArrTabsDep.Length), ptrDepTabs)
        hdlDepTabs.Free()
        hdlArrTabs.Free()

        Timetable_Init()

    End Sub

    Private Sub Timetable_Init()
        ' set airports box lb to all aiports

        Dim i As Integer

        ' The airport list is rebuilt from listAP_Main every time. Both result lists are emptied
        ' so none of the old airport's legs stay on screen.
        lbAirports.Items.Clear()
        lbArrivals.Items.Clear()   'just for cleanliness
        lbDepartures.Items.Clear()
        For i = 0 To listAP_Main.Count - 1
            lbAirports.Items.Add(listAP.GetAPName_Index(listAP_Main, i))
        Next

        lbAirports.Refresh()
        lblAirport.Text = ""

    End Sub
    ''' <summary>
    ''' Clearing the shared reference makes Open build a fresh form instead of showing a disposed
    ''' one.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormClosing
        frmArr_Dep.Dispose()
        frmArr_Dep = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilt from scratch by every ShowArrDep call. Nothing in it survives a change of airport or
    ''' day.
    ''' </summary>
    Dim listLegs As New List(Of ADListItem)    'holds all legs that arrive/depart airport selected
    Dim rbArr_Day, rbDep_Day As RadioButton    'the checked day of each list, Nothing for all days

    Private Sub SelectDOW(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    rbArr_Mon.Click, rbArr_Tue.Click, rbArr_Wed.Click, rbArr_Thu.Click, _
    rbArr_Fri.Click, rbArr_Sat.Click, rbArr_Sun.Click, _
    rbDep_Mon.Click, rbDep_Tue.Click, rbDep_Wed.Click, rbDep_Thu.Click, _
     rbDep_Fri.Click, rbDep_Sat.Click, rbDep_Sun.Click
        ' AutoCheck is off, so this handler does the toggling. The old state is the day kept in
        ' rbArr_Day/rbDep_Day, as Mono's RadioButton checks itself on click even with AutoCheck
        ' off. Clicking the checked day unchecks it, which means all days; clicking another day
        ' checks only that one.
        Dim fState As Boolean = sender Is rbArr_Day OrElse sender Is rbDep_Day


        If sender Is Me.rbArr_Sun Or sender Is Me.rbArr_Mon Or sender Is Me.rbArr_Tue Or _
        sender Is Me.rbArr_Wed Or sender Is Me.rbArr_Thu Or sender Is Me.rbArr_Fri Or _
        sender Is Me.rbArr_Sat Then

            Me.rbArr_Sun.Checked = False
            Me.rbArr_Mon.Checked = False
            Me.rbArr_Tue.Checked = False
            Me.rbArr_Wed.Checked = False
            Me.rbArr_Thu.Checked = False
            Me.rbArr_Fri.Checked = False
            Me.rbArr_Sat.Checked = False
            rbArr_Day = If(fState, Nothing, DirectCast(sender, RadioButton))
        Else
            Me.rbDep_Sun.Checked = False
            Me.rbDep_Mon.Checked = False
            Me.rbDep_Tue.Checked = False
            Me.rbDep_Wed.Checked = False
            Me.rbDep_Thu.Checked = False
            Me.rbDep_Fri.Checked = False
            Me.rbDep_Sat.Checked = False
            rbDep_Day = If(fState, Nothing, DirectCast(sender, RadioButton))
        End If

        DirectCast(sender, RadioButton).Checked = Not fState

        ' Shows a message box only when a day is clicked and no airport is selected.
        If lbAirports.SelectedIndex >= 0 Then
            ShowArrDep()
        Else
            MsgBox("No airport selected", MsgBoxStyle.Critical)

        End If



    End Sub
    Private Sub lbAirports_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbAirports.SelectedIndexChanged
        ShowArrDep()

    End Sub
    Private Sub ShowArrDep()
        Dim idxAP As Integer = Me.lbAirports.SelectedIndex
        If idxAP = -1 Then Exit Sub
        lblAirport.Text = Me.lbAirports.Items(idxAP).ToString

        ' center airport label
        Dim g As Graphics = CreateGraphics()
        Dim ft As Font = lblAirport.Font
        ' Centers the label on the form and then shifts it 15 px left. For a form 999 px wide and
        ' text 71 px wide: (999 - 71) / 2 - 15 = 449.
        lblAirport.Location = New Point(CInt((Width - g.MeasureString(lblAirport.Text, ft).Width) / 2) - 15, lblAirport.Location.Y)
        g.Dispose()

        ' get ICAO designator
        Dim strNameICAO As String = listAirport.GetAirportICAO(lblAirport.Text)

        ' refresh vars and listboxes
        lbArrivals.Items.Clear()
        lbDepartures.Items.Clear()
        listLegs.Clear()

        ' loop thru all FP's recording all legs (in utc) that arr or dep the airport
        Dim intAIndex As Integer, intInd As Integer, curLeg As ListFP.FPListItem.Leg
        Dim fp As ListFP.FPListItem, cntDests As Integer, strDestinations As String
        Dim strDestIATA As String, fNo As Integer
        Dim iDest, intTInd As Integer, intDays As Integer, intDay As Integer, strReg As String
        For intAIndex = 0 To listFP_Main.Count - 1
            fp = listFP_Main(intAIndex)

            If fp.ACRefNo <= 0 Then Continue For   'skip canceled FP's
            cntDests = fp.Legs.Count
            ' The origin of the first leg is taken as the destination of the last leg. After each
            ' leg, the origin moves on to that leg's destination.
            strDestinations = fp.Legs(cntDests - 1).Dest_ICAO
            strDestIATA = fp.Legs(cntDests - 1).Dest_IATA
            fNo = fp.Legs(cntDests - 1).Dest_UTCOffset_Std
            iDest = fp.Legs(cntDests - 1).Dest_UTCOffset_Sum
            strReg = fp.ACReg

            For intInd = 0 To cntDests - 1  '(0 is first leg)
                curLeg = fp.Legs(intInd)

                ' A leg is kept when either its origin or its destination is the selected airport.
                If strDestinations.Equals(strNameICAO, StringComparison.OrdinalIgnoreCase) Or _
                    curLeg.Dest_ICAO.Equals(strNameICAO, StringComparison.OrdinalIgnoreCase) Then
                    ' Used to spread a plan that repeats within a day into one copy per slot. With
                    ' Repeat 480 the copies get +960, +480 and +0 minutes, and the loop ends once
                    ' intTInd drops below 0.
                    intTInd = 1440 - fp.Repeat
#Region " Loop through all repeat times "
                    Do
                        Dim legAD As New ADListItem
                        Dim fCombined As Boolean
                        With legAD
                            .Orig_ICAO = strDestinations
                            .Orig_IATA = strDestIATA
                            .Orig_UTCOffset_Std = fNo
                            .Orig_UTCOffset_Sum = iDest
                            .Dest_ICAO = curLeg.Dest_ICAO
                            .Dest_IATA = curLeg.Dest_IATA
                            .Dest_UTCOffset_Std = curLeg.Dest_UTCOffset_Std
                            .Dest_UTCOffset_Sum = curLeg.Dest_UTCOffset_Sum
                            .DepTime = curLeg.DepTime
                            .Duration = curLeg.Duration
                            .FN = curLeg.FN
                            .Reg = strReg
                            .Repeat = fp.Repeat

                            ' The days of week come from the plan's own DepTime and Repeat; a plan
                            ' repeating within a day flies every day. Each day the leg flies
                            ' records this plan's index in FPIndex.
                            LegDOWFromTimeValue(curLeg.DepTime, Math.Max(fp.Repeat, 1440), .DOW)
                            For intDay = 0 To 6
                                If .DOW(intDay) Then .FPIndex(intDay) = intAIndex
                            Next
                            fCombined = False
                            ' Legs from different weekly plans are merged when destination, FN and
                            ' duration are equal and times of day differ by at most 2 minutes.
                            ' CombineLegDOW comes last, so it only runs for legs that already
                            ' match. The loop does not stop at the first match.
                            If fp.Repeat = 10080 Then   'combine duplicate legs if repeat is weekly
                                intDays = .DepTime Mod 1440    'get just depTime of day
                                ' idxAP is reused as a counter; the selected airport index is not
                                ' needed after this point.
                                For idxAP = 0 To listLegs.Count - 1
                                    If listLegs(idxAP).Dest_ICAO.Equals(.Dest_ICAO, StringComparison.OrdinalIgnoreCase) AndAlso _
                                              listLegs(idxAP).FN = .FN AndAlso _
                                             Math.Abs((listLegs(idxAP).DepTime Mod 1440) - intDays) <= 2 AndAlso _
                                             listLegs(idxAP).Duration = .Duration AndAlso _
                                             CombineLegDOW(listLegs(idxAP).DOW, .DOW, _
                                               listLegs(idxAP).FPIndex, .FPIndex) Then
                                        fCombined = True
                                    End If
                                Next
                            ElseIf fp.Repeat < 1440 Then  'convert FP's that repeat daily (every odd number of hours) to flights that
                                '  only repeat once each week, by adding 1440 to deptime and adjusting for DOW change
                                .Repeat = 1440
                                .DepTime += intTInd
                                intTInd -= fp.Repeat    'reset timer

                            End If

                            If Not fCombined Then listLegs.Add(legAD)
                        End With
                        ' Plans that repeat daily or less often give exactly one entry per leg.
                        If intTInd < 0 Or fp.Repeat >= 1440 Then Exit Do
                    Loop
#End Region

                End If

                strDestinations = curLeg.Dest_ICAO
                strDestIATA = curLeg.Dest_IATA
                fNo = curLeg.Dest_UTCOffset_Std
                iDest = curLeg.Dest_UTCOffset_Sum
            Next intInd
        Next
        Dim iArrDOWSelected As Integer = DOWSelection(True)
        Dim iDepDOWSelected As Integer = DOWSelection(False)

        ' loop thru list adding arrivals and departures to listboxes
        Dim aryADTime(6) As Boolean, legAD2 As ADListItem
        Dim ltTime As Integer
        For Each legAD2 In listLegs
            ' Arrival time is departure plus duration. The destination test comes first, so a leg
            ' whose origin and destination are both this airport is listed only as an arrival.
            ltTime = legAD2.DepTime + legAD2.Duration


            ' loop thru repeat times adding legs to listboxes


            If legAD2.Dest_ICAO.Equals(strNameICAO, StringComparison.OrdinalIgnoreCase) Then
                aryADTime = AdjustForTimeZone_DOW(ltTime, False, legAD2.Dest_UTCOffset_Std, legAD2.Dest_UTCOffset_Sum, legAD2.DOW)
                ' Brings FPIndex in line with the day shift the local time zone caused, so each
                ' day's plan index sits under the day shown.
                AdjustFPIndex(legAD2.FPIndex, aryADTime, legAD2.DOW)
                ' if all days selected or only day corresp to day in dow matrix is selected add this leg to listbox
                If iArrDOWSelected < 0 OrElse aryADTime(iArrDOWSelected) Then
                    ' A selected day of -1 means no day is checked, and every leg is shown.
                    lbArrivals.Items.Add(New ADList(legAD2.FPIndex, FormatTime(ltTime, 0, legAD2.Dest_UTCOffset_Std, _
                        legAD2.Dest_UTCOffset_Sum, legAD2.Repeat, False, legAD2.Orig_UTCOffset_Std, legAD2.Orig_UTCOffset_Sum) & vbTab & _
                        CStr(legAD2.FN) & vbTab & legAD2.Reg & vbTab & GetAPName(legAD2, False) & _
                      FormatDOW(ltTime, legAD2.Dest_UTCOffset_Std, legAD2.Dest_UTCOffset_Sum, legAD2.DOW, legAD2.Repeat)))
                End If
            ElseIf legAD2.Orig_ICAO.Equals(strNameICAO, StringComparison.OrdinalIgnoreCase) Then
                aryADTime = AdjustForTimeZone_DOW(legAD2.DepTime, False, legAD2.Orig_UTCOffset_Std, legAD2.Orig_UTCOffset_Sum, legAD2.DOW)
                AdjustFPIndex(legAD2.FPIndex, aryADTime, legAD2.DOW)
                ' if all days selected or only day corresp to day in dow matrix is selected add this leg to listbox
                If iDepDOWSelected < 0 OrElse aryADTime(iDepDOWSelected) Then
                    lbDepartures.Items.Add(New ADList(legAD2.FPIndex, FormatTime(legAD2.DepTime, 0, legAD2.Orig_UTCOffset_Std, _
                        legAD2.Orig_UTCOffset_Sum, legAD2.Repeat, False, 0, 0) & vbTab & _
                     CStr(legAD2.FN) & vbTab & legAD2.Reg & vbTab & _
                     GetAPName(legAD2, True) & FormatDOW(legAD2.DepTime, legAD2.Orig_UTCOffset_Std, _
                     legAD2.Orig_UTCOffset_Sum, legAD2.DOW, legAD2.Repeat)))
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Rotates FPIndex by one day in place. Nothing changes when the local days equal the leg's
    ''' days. If local day i equals leg day i+1 for every i, entries move one day earlier; any other
    ''' mismatch is treated as one day later. Example: a Monday leg shown on Sunday moves FPIndex(1)
    ''' to FPIndex(0).
    ''' </summary>
    Private Sub AdjustFPIndex(ByRef FPIndex() As Integer, ByRef bDOW() As Boolean, ByRef legDOW() As Boolean)
        Dim i As Integer, itmp As Integer

        For i = 6 To 0 Step -1
            If bDOW(i) Xor legDOW(i) Then Exit For
        Next

        If i >= 0 Then
            For i = 6 To 0 Step -1
                If bDOW(i) <> legDOW(((i + 1) Mod 7)) Then Exit For
            Next

            If i >= 0 Then
                itmp = FPIndex(6)
                For i = 5 To 0 Step -1
                    FPIndex(i + 1) = FPIndex(i)
                Next
                FPIndex(0) = itmp
            Else
                itmp = FPIndex(0)
                For i = 1 To 6
                    FPIndex(((i - 1) Mod 7)) = FPIndex(i)
                Next
                FPIndex(6) = itmp
            End If
        End If
    End Sub


    ''' <summary>
    ''' fOrig True returns the destination name (the "To" column); False returns the origin name
    ''' (the "From" column).
    ''' </summary>
    Private Function GetAPName(ByRef leg As ADListItem, ByVal fOrig As Boolean) As String

        Dim strAP As String

        If fOrig Then
            strAP = leg.Dest_ICAO
        Else
            strAP = leg.Orig_ICAO
        End If

        Dim name As String = listAP.GetAPName_Index(listAP_Main, listAP.GetAPListIndex_ICAO(listAP_Main, strAP))
        Dim iCity As Integer
        Using g As Graphics = CreateGraphics()
            Dim ft As Font = lbArrivals.Font

            If name <> "" Then
                iCity = name.IndexOf("(")
                If iCity >= 0 Then
                    ' Keeps only the text between the first "(" and the last character.
                    name = name.Substring(iCity + 1, name.Length - iCity - 2)
                    ' Names over 115 px are cut to at most 105 px and get "..." so the day columns
                    ' stay aligned.
                    If g.MeasureString(name, ft).Width > 115 Then
                        Do
                            name = name.Substring(0, name.Length - 1)
                        Loop While g.MeasureString(name, ft).Width > 105
                        name += "..."
                    End If
                End If
            Else
                'child was blank...just use IATA designator surrounded by parens
                name = listAirport.GetAirportIATA_ICAO(strAP)
                ' Fallback order is the IATA code, then the ICAO code, in parentheses.
                If name = "" Then name = strAP  'if no IATA designator, just use ICAO designator
                name = "(" & name & ")"
            End If
        End Using
        Return name

    End Function

    Private Function GetReg(ByRef leg As ADListItem) As String
        Dim reg As String = leg.Reg
        Dim iCity As Integer
        Using g As Graphics = CreateGraphics()

            Dim ft As Font = lbArrivals.Font

            If reg <> "" Then
                iCity = reg.IndexOf("(")
                If iCity >= 0 Then
                    reg = reg.Substring(iCity + 1, reg.Length - iCity - 2)
                    If g.MeasureString(reg, ft).Width > 40 Then
                        Do
                            reg = reg.Substring(0, reg.Length - 1)
                        Loop While g.MeasureString(reg, ft).Width > 35
                    End If
                End If
            End If
        End Using
        Return reg
    End Function

    Private Sub btnDump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDump.Click
        ' copy the listboxes to a textfile and then show it
        Dim idxAP As Integer = Me.lbAirports.SelectedIndex
        ' Both checks are needed: listLegs can hold legs while the day filters leave both
        ' listboxes empty, and the reverse cannot happen.
        If listLegs.Count <= 0 OrElse idxAP = -1 Then
            MsgBox("No arrivals or departures to report.")
            Exit Sub
        End If

        ' The file is overwritten on each dump.
        Dim item As String, fname As String = Application.StartupPath & "\Work\Arrivals and Departures.txt"

        Dim s As String = "Arrivals and departures for " & lbAirports.Items(idxAP).ToString.ToUpper & _
            vbCrLf & vbCrLf & vbTab & vbTab & vbTab & "Arrivals" & _
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
            "Departures" & vbCrLf & vbCrLf _
            & "Time" & vbTab & "FN" & vbTab & " Reg" & vbTab & "  From" & vbTab & vbTab & vbTab & _
            "S" & vbTab & "M" & vbTab & "T" & vbTab & "W" & vbTab & "T" & vbTab & "F" & vbTab & "S" & vbTab & _
            "Time" & vbTab & "FN" & vbTab & " Reg" & vbTab & "   To" & vbTab & vbTab & vbTab & _
            "S" & vbTab & "M" & vbTab & "T" & vbTab & "W" & vbTab & "T" & vbTab & "F" & vbTab & "S" & vbCrLf & vbCrLf
        Dim cntArr As Integer = lbArrivals.Items.Count
        Dim cntDep As Integer = lbDepartures.Items.Count
        idxAP = 0
        ' Row n pairs the nth arrival with the nth departure. The shorter list is padded.
        Do While idxAP < cntArr Or idxAP < cntDep
            If idxAP < cntArr Then
                item = lbArrivals.Items(idxAP).ToString
                item = FormatItem(item)
                s &= item
            Else
                ' Thirteen tabs stand in for a missing arrival so departures stay under the
                ' Departures heading.
                s &= Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9)
            End If

            If idxAP < cntDep Then
                item = lbDepartures.Items(idxAP).ToString
                item = FormatItem(item)
                s &= Chr(9) & item
            End If
            s &= Chr(13) & Chr(10)
            idxAP += 1
        Loop
        My.Computer.FileSystem.WriteAllText(fname, s, False)
        Beep()

        Dim myProcess As New Process

        myProcess.EnableRaisingEvents = True
        ' Opening the file path through the shell uses the file association for .txt.
        myProcess.StartInfo.FileName = fname
        myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

        myProcess.Start()
        myProcess.Dispose()

    End Sub

    ''' <summary>
    ''' Expects the tab-separated layout built in ShowArrDep: time, FN, registration, name, then the
    ''' day columns. Width is measured in Lucida Console 10.
    ''' </summary>
    Private Function FormatItem(ByVal item As String) As String

        ' This function formats each line in listbox for dump
        ' (It doesn't seem possible to use tabstops in textboxes, so instead,
        '  remove entire item, insert tabs, then replace the items one at a time.
        '  The showstopper is the From (or To) field. If this is too long, it is truncated.
        '  If it is too short, it is padded with tabs.)
        Dim tDisplay As Font = New Font("Lucida Console", 10)
        Dim s As String
        Dim w, i, intNextTab As Integer
        s = ""

        i = item.IndexOf(vbTab)     'first tab
        If i >= 0 Then
            intNextTab = item.Substring(i + 1).IndexOf(vbTab)  'second tab
            If intNextTab >= 0 Then
                i += intNextTab + 2
                ' Time and FN are copied unchanged, including their trailing tabs.
                s = item.Substring(0, i)
                intNextTab = item.Substring(i).IndexOf(vbTab)  '3rd tab
                If intNextTab >= 0 Then
                    Dim arr_or_Dep As String
                    ' arr_or_Dep holds the third field, the registration.
                    arr_or_Dep = item.Substring(i, intNextTab)

                    i += intNextTab + 1
                    'get width of tab stop in ticks
                    w = TextRenderer.MeasureText(vbTab, tDisplay, New Size(0, 0), TextFormatFlags.ExpandTabs).Width

                    ' A registration wider than one tab is cut to under one tab less 5 px.
                    If TextRenderer.MeasureText(arr_or_Dep, tDisplay).Width > w Then
                        Do While TextRenderer.MeasureText(arr_or_Dep, tDisplay).Width > w - 5
                            arr_or_Dep = arr_or_Dep.Substring(0, arr_or_Dep.Length - 1)

                        Loop
                    End If
                    s &= arr_or_Dep & Chr(9)
                    intNextTab = item.Substring(i).IndexOf(vbTab)  '4th tab
                    If intNextTab >= 0 Then
                        Dim regnum As String
                        ' regnum holds the fourth field up to the next tab.
                        regnum = item.Substring(i, intNextTab)
                        i += intNextTab + 1
                        ' The fourth field gets three tab widths: it is cut with "..." when
                        ' longer, or padded with tabs until it fills them.
                        w = TextRenderer.MeasureText(vbTab & vbTab & vbTab, tDisplay, New Size(0, 0), TextFormatFlags.ExpandTabs).Width
                        If TextRenderer.MeasureText(regnum, tDisplay).Width > w Then
                            Do While TextRenderer.MeasureText(regnum, tDisplay).Width >= w - 15
                                regnum = regnum.Substring(0, regnum.Length - 1)
                            Loop
                            regnum &= "..."
                        Else
                            regnum &= Chr(9)
                            ' Three tabs always reach the third stop; Mono's TextRenderer does not
                            ' widen a string for its tabs, so the width alone would never get there.
                            Do While TextRenderer.MeasureText(regnum, tDisplay, New Size(0, 0), TextFormatFlags.ExpandTabs).Width < w _
                                    AndAlso Not regnum.EndsWith(vbTab & vbTab & vbTab)
                                regnum &= Chr(9)
                            Loop
                        End If
                        s &= regnum
                    End If
                End If
            End If
        Else ' there are no fp indexes
            i = 0
        End If

        ' The remaining text, from the day columns on, is appended as is. A line with no tab is
        ' returned whole.
        tDisplay.Dispose()
        Return s & item.Substring(i)
    End Function

    Private Function LimitRegWidth(ByVal item As String) As String

        ' This function limits the width of the register portion of
        ' the listbox entry

        Dim tDisplay As Font = New Font("Lucida Console", 10)
        Dim w, i As Integer

        i = item.IndexOf(vbTab)     'first tab
        If i >= 0 Then
            i = item.Substring(i + 1).IndexOf(vbTab) + i + 1  'second tab
        End If
        If i >= 0 Then
            'get width of tab stop in ticks
            Dim s As String = ""
            Dim s1 As String = ""
            Dim s2 As String = ""
            s1 = item.Substring(0, i + 1)
            s2 = item.Substring(i + 1)
            i = s2.IndexOf(vbTab)
            s = s2.Substring(i)
            s2 = s2.Substring(0, i)
            w = TextRenderer.MeasureText(vbTab & vbTab & vbTab, tDisplay, New Size(0, 0), TextFormatFlags.ExpandTabs).Width


            If TextRenderer.MeasureText(s2, tDisplay).Width > w Then
                Do While TextRenderer.MeasureText(s2, tDisplay).Width > w - 5

                    s2 = s2.Substring(0, s2.Length - 1)
                Loop
            Else
                Dim reg As String
                w = TextRenderer.MeasureText(vbTab & vbTab, tDisplay, New Size(0, 0), TextFormatFlags.ExpandTabs).Width + 10
                reg = ""
                While TextRenderer.MeasureText(reg & s2, tDisplay).Width < w
                    reg &= Chr(32)
                End While
                s2 &= reg
            End If
            item = s1 & s2 & s
        End If

        Return item
    End Function

    ''' <summary>
    ''' Selects in the plan editor the plans behind the double-clicked entry. When a day is checked,
    ''' only that day's plan is selected.
    ''' </summary>
    Private Sub SelectFPFromArrDep(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbArrivals.DoubleClick, lbDepartures.DoubleClick

        Dim intIndex(6) As Integer, i As Integer, iDayOfWeek As Integer
        If FPEditor.FPEditorVisible Then
            If DirectCast(sender, ListBox).SelectedItem Is Nothing Then Exit Sub
            If sender Is lbArrivals Then
                'in order to select FP, user must select arr OR dep on a given day on the timetable
                ' First get last day selected and if only one day is selected, retrieve FPIndex for that day
                iDayOfWeek = DOWSelection(True)
                intIndex = (DirectCast(lbArrivals.SelectedItem, ADList)).FPIndex
            Else
                iDayOfWeek = DOWSelection(False)

                intIndex = (DirectCast(lbDepartures.SelectedItem, ADList)).FPIndex
            End If
            ' Clears the editor's selection before adding, so only plans from this entry stay
            ' selected.
            FPEditor.FPEditorSelectFP(-1) 'reset selection
            For i = 0 To 6
                ' Days with no plan hold a negative index and are skipped.
                If intIndex(i) >= 0 And (iDayOfWeek < 0 Or i = iDayOfWeek) Then
                    FPEditor.FPEditorSelectFP(intIndex(i))
                End If
            Next
        Else
            MsgBox("The FP Editor must be open to use this function.")
        End If
    End Sub

    ' Returns the index of the checked day of week, else -1
    Private Function DOWSelection(ByVal bArr As Boolean) As Integer
        ' 0 is Sunday through 6 for Saturday, the same order as the DOW arrays and the "S M T W T
        ' F S" headings.
        If bArr Then
            If rbArr_Sun.Checked Then
                DOWSelection = 0
            ElseIf rbArr_Mon.Checked Then
                DOWSelection = 1
            ElseIf rbArr_Tue.Checked Then
                DOWSelection = 2
            ElseIf rbArr_Wed.Checked Then
                DOWSelection = 3
            ElseIf rbArr_Thu.Checked Then
                DOWSelection = 4
            ElseIf rbArr_Fri.Checked Then
                DOWSelection = 5
            ElseIf rbArr_Sat.Checked Then
                DOWSelection = 6
            Else
                DOWSelection = -1

            End If
        ElseIf rbDep_Sun.Checked Then
            DOWSelection = 0
        ElseIf rbDep_Mon.Checked Then
            DOWSelection = 1
        ElseIf rbDep_Tue.Checked Then
            DOWSelection = 2
        ElseIf rbDep_Wed.Checked Then
            DOWSelection = 3
        ElseIf rbDep_Thu.Checked Then
            DOWSelection = 4
        ElseIf rbDep_Fri.Checked Then
            DOWSelection = 5
        ElseIf rbDep_Sat.Checked Then
            DOWSelection = 6
        Else
            DOWSelection = -1
        End If
    End Function

End Class
