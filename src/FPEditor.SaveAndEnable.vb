' Partial class of the flight plan editor form that commits the leg editor's fields into the main
' leg list and sets which editor controls are enabled. SaveLeg validates the text boxes into a
' template leg, checks its times against the neighbouring legs and replaces the selected legs. It
' then sorts listLG_Main, rebuilds the display list listLG_DpyCtrl from it and refreshes the list
' box. SaveCurrentChanges decides whether pending edits must be saved before the editor is
' reloaded, and GetOrigAP takes a leg's origin from the destination of the displayed row before
' it. The enable routines depend on each other: EnableBaseFields sets bBaseFieldsEnabled,
' EnableLegFields reads it and sets bLegFieldsEnabled, and EnableLegSaveButtons reads that flag in
' turn.
Imports AIFP2.Utilities
Imports AIFP2.ListLG

Partial Public Class FPEditor
    Inherits System.Windows.Forms.Form

#Region "Leg List"
    ''' <summary>
    ''' Builds a template leg, lgTNG, from the editor boxes and writes it over every selected row.
    ''' It returns True only when no validation error was found. When several rows are selected, a
    ''' blank box is not an error; it is stored as a marker value (time -2500, altitude -1000,
    ''' flight number -1). With bIgnoreErrors set, each later step and the list update still run
    ''' after an error, no message box is shown, and the return value still reports the error.
    ''' Warnings about overlap with neighbouring legs fill sz but never set bError.
    ''' </summary>
    Private Function SaveLeg(ByVal iIndex As Integer, ByVal bIgnoreErrors As Boolean) As Boolean
        Dim bError As Boolean
        Dim bOK As Boolean
        Dim bDOW(6) As Boolean
        Dim fDOW_Loop As Boolean

        Dim dpyItem As LGListItem
        Dim iDOW As Integer
        Dim i As Integer
        Dim lgNew As New LGListItem, lgMod As LGListItem
        Dim lgTNG As New LGListItem
        Dim listLG_Temp As New List(Of LGListItem)
        Dim listDelete As New List(Of Integer)
        Dim listDOW As New List(Of Integer)
        Dim iDay As Integer
        Dim iNewDays As Integer
        Dim lgUserETA As LGListItem = Nothing
        Dim lgUserDep As LGListItem = Nothing
        Dim iTime As Integer
        Dim iTimeOff As Integer
        Dim sz As String
        Dim sICAO As String
        Dim iRepeat As Integer


        Dim DAY_Str() As String = {"Sunday", "Monday", "Tuesday", "Wednesday", _
                                    "Thursday", "Friday", "Saturday"}

        dpyItem = New LGListItem
        listDOW = New List(Of Integer)
        listDelete = New List(Of Integer)

        ' An index above the list count ends the save at once with False, and nothing is changed.
        bError = iIndex > listLG_Main.Count
        If bError Then
            Return Not bError
        End If

        ' These are positions in the leg list box. When more than one is selected, fDOW_Loop turns
        ' on the multi-edit rules used throughout the method.
        For i = 0 To lbLegs.SelectedIndices.Count - 1
            listDOW.Add(lbLegs.SelectedIndices.Item(i))
        Next

        iRepeat = GetRepeatFromChk()

        fDOW_Loop = (listDOW.Count > 1)

        sz = ""
        lgTNG.Orig_ICAO = ""
        lgTNG.Dest_ICAO = ""
        lgTNG.TNG = chkTNG.Checked
        ' The origin is checked whenever it is filled in, and always in single-leg edits.
        ' ValidateAirport signals failure with either "*" or an empty string. The UTC offsets read
        ' here drive the departure time and day conversions further down.
        If tbOrig.Text <> "" Or Not fDOW_Loop Then
            sICAO = ValidateAirport(listAP_Main, tbOrig.Text, False, False, False, fTargetFSVer, True)
            bError = (sICAO = "*") Or (sICAO = "")
            If bError Then
                sz = "The originating airport is missing or not valid."
            Else
                lgTNG.Orig_ICAO = GetAirportICAO(sICAO)
                GetUTCOffsets_ICAO(listAP_Main, lgTNG.Orig_ICAO, lgTNG.Orig_HasUTCOffset, _
                               lgTNG.Orig_UTCOffset_Std, lgTNG.Orig_UTCOffset_Sum)
            End If
        End If
        ' The destination is checked only when the origin passed, and in multi-edit only when its
        ' own box is not blank.
        If Not bError And (tbDest.Text <> "" Or Not fDOW_Loop) Then
            sICAO = ValidateAirport(listAP_Main, tbDest.Text, False, False, False, fTargetFSVer, True)
            bError = (sICAO = "*") Or (sICAO = "")
            If bError Then
                sz = "The destination airport is missing or not valid."
            Else
                lgTNG.Dest_ICAO = GetAirportICAO(sICAO)
                lgTNG.Dest_IATA = GetAirportIATA_ICAO(lgTNG.Dest_ICAO)
                GetUTCOffsets_ICAO(listAP_Main, lgTNG.Dest_ICAO, lgTNG.Dest_HasUTCOffset, _
                               lgTNG.Dest_UTCOffset_Std, lgTNG.Dest_UTCOffset_Sum)
            End If
        End If

        ' There is always a Dest AP, but there is not necessarily a Orig AP

        lgTNG.CheckDOW = rb24Hr.Checked
        ' Index 0 of the day flags is Sunday, as in GetDOWFromChk.
        bDOW = GetDOWFromChk()

        ' In consolidated mode the entered times are taken as times of day. Otherwise MinsFromDOW
        ' turns the checked days and the repeat period into a minute offset, and that offset is
        ' added to the entered departure and ETA times.
        If bConsolidate Then
            iTimeOff = 0
        Else
            iTimeOff = MinsFromDOW(bDOW, iRepeat)
        End If

        If Not bError Or bIgnoreErrors Then
            sICAO = tbDepTime.Text.Trim
            ' A blank departure time in multi-edit keeps the marker value and the unconverted day
            ' flags.
            If sICAO = "" And fDOW_Loop Then
                lgTNG.DepTime = -2500
                lgTNG.DOW = bDOW
            Else
                bError = (ValidateUserEnteredTime(sICAO, False) = "")
                If Not bError Then
                    ' The day flags and the departure time are converted with the same origin
                    ' offsets, so a departure that crosses midnight in conversion moves its days
                    ' with it. NormalizeTime then brings the result back inside one repeat period.
                    iTime = TimeValue(sICAO, iRepeat)
                    lgTNG.DOW = AdjustForTimeZone_DOW(iTime, True, _
                                                    lgTNG.Orig_UTCOffset_Std, lgTNG.Orig_UTCOffset_Sum, bDOW)
                    lgTNG.DepTime = NormalizeTime(AdjustForTimeZone_Time(iTime + iTimeOff, True, _
                                                    lgTNG.Orig_UTCOffset_Std, lgTNG.Orig_UTCOffset_Sum), iRepeat)

                    ' Consolidated legs keep only the time of day; for example, a normalized
                    ' departure of 1500 minutes becomes 1500 Mod 1440 = 60.
                    If bConsolidate Then
                        lgTNG.DepTime = lgTNG.DepTime Mod MINUTES_IN_DAY
                    End If
                End If
                If bError Then
                    tbDepTime.Focus()
                End If
            End If
        End If

        If Not bError Or bIgnoreErrors Then
            sICAO = tbUserETA.Text.Trim
            ' A blank ETA in multi-edit stores the marker value and skips the duration path.
            If sICAO = "" And fDOW_Loop Then
                lgTNG.ArrTime = -2500
            Else
                If tbUserETA.Text.Trim <> "" Then  ' Value entered in ETA takes precedence
                    sICAO = tbUserETA.Text
                    sICAO = ValidateUserEnteredTime(sICAO, True)
                    bError = (sICAO = "")
                    If Not bError Then
                        lgTNG.IsUserETA = True
                        ' The arrival is converted with the destination's offsets, not the
                        ' origin's. The duration is therefore the difference of two times that are
                        ' both in UTC.
                        lgTNG.ArrTime = NormalizeTime(AdjustForTimeZone_Time(TimeValue(sICAO, iRepeat) + iTimeOff, _
                                                      True, lgTNG.Dest_UTCOffset_Std, lgTNG.Dest_UTCOffset_Sum), iRepeat)
                        lgTNG.Duration = lgTNG.ArrTime - lgTNG.DepTime
                    End If
                Else
                    ' Val stops at the first non-numeric character. So "2:30" gives 2 * 60 from
                    ' the hours plus 30 from the text after the colon, for a duration of 150
                    ' minutes.
                    lgTNG.Duration = MakeInt(Val(tbDuration.Text) * 60 + _
                                            Val(tbDuration.Text.Substring(tbDuration.Text.IndexOf(":") + 1)), "")
                    lgTNG.ArrTime = lgTNG.DepTime + lgTNG.Duration
                End If
                If Not bError Then
                    ' A departure plus duration that runs past the end of the repeat period is
                    ' wrapped back into it here.
                    lgTNG.ArrTime = NormalizeTime(lgTNG.ArrTime, iRepeat)

                    If bConsolidate Then
                        lgTNG.ArrTime = lgTNG.ArrTime Mod MINUTES_IN_DAY
                    End If
                Else
                    tbUserETA.Focus()
                End If
            End If
        End If

        ' The neighbour check runs only for unconsolidated plans with more than one leg. The
        ' display row's Index_DOW gives, for each weekday, the main-list index of the leg flown
        ' that day, and a negative value means no leg on that day. The loop stops at the first
        ' conflict found.
        If (Not bError Or bIgnoreErrors) And listLG_Main.Count > 1 And Not bConsolidate Then

            dpyItem = listLG_DpyCtrl.Item(iIndex)
            iDay = 0
            Do
                iDOW = dpyItem.Index_DOW(iDay)
                If iDOW >= 0 Then
                    If iDOW > 0 Then
                        ' The leg before index 0 is the last leg of the list. Its departure is
                        ' moved back one period so that times compare across the wrap. For
                        ' example, with a 1440-minute repeat, a last leg departing at 1380 for 120
                        ' minutes arrives at 1380 - 1440 + 120 = 60.
                        lgMod = listLG_Main.Item(iDOW - 1)
                        iTimeOff = 0
                    Else
                        lgMod = listLG_Main.Item(listLG_Main.Count - 1)
                        iTimeOff = -iRepeat ' Wrap indexing to the other end of the list
                    End If
                    If Not CheckTime2Later(lgMod.DepTime + iTimeOff + lgMod.Duration, _
                                           lgTNG.DepTime, iRepeat, lgMod.TNG, mnuFP_Sit_Minimum.Checked) Then
                        sz = "WARNING: This leg is scheduled to depart before "
                        If mnuFP_Sit_Minimum.Checked Then
                            sz &= "or  very close to "
                        End If
                        sz &= "the arrival time of the previous leg."
                        Exit Do
                    End If

                    ' The leg after the last one is the first leg, moved forward one period for
                    ' the same reason.
                    If iDOW < listLG_Main.Count - 1 Then
                        lgMod = listLG_Main.Item(iDOW + 1)
                        iTimeOff = 0
                    Else
                        lgMod = listLG_Main.Item(0)
                        iTimeOff = iRepeat ' Wrap indexing to the other end of the list
                    End If
                    If Not CheckTime2Later(lgTNG.ArrTime, lgMod.DepTime + iTimeOff, iRepeat, _
                                           lgTNG.TNG, mnuFP_Sit_Minimum.Checked) Then
                        sz = "WARNING: The arrival time of this leg is later than "
                        If mnuFP_Sit_Minimum.Checked Then
                            sz &= "or  very close to "
                        End If
                        sz &= "the departure time of the following leg."
                        Exit Do
                    End If
                End If
                iDay += 1
            Loop While (iDay <= 6)

        End If

        If Not bError Or bIgnoreErrors Then
            ' A blank altitude is allowed only in multi-edit. ValidateAltitude returns an empty
            ' string when the value passes, and otherwise the message to show.
            If tbAlt.Text.Trim = "" And fDOW_Loop Then
                lgTNG.Alt = -1000
            Else
                sICAO = tbAlt.Text.Trim
                bError = (sICAO = "")
                If Not bError Then
                    lgTNG.Alt = MakeInt(sICAO, "Altitude")
                    sICAO = ValidateAltitude(lgTNG.Alt)
                    bError = (sICAO <> "")
                    If bError Then
                        sz = sICAO
                    End If
                Else
                    sz = "Altitude for this leg not set"
                End If
                If bError Then
                    tbAlt.Focus()
                End If
            End If
        End If

        If Not bError Or bIgnoreErrors Then
            ' Flight number selected means UseFN = 1, and registration or neither means 0.
            ' Choosing registration requires a tail number.
            If tbFN.Text.Trim = "" And fDOW_Loop Then
                lgTNG.FN = -1
            Else
                lgTNG.FN = MakeInt(tbFN.Text.Trim, "Flight No.")
            End If
            If rbF.Checked Then
                lgTNG.UseFN = 1
            Else
                lgTNG.UseFN = 0
            End If
            If rbR.Checked Then
                lgTNG.UseFN = 0
                bError = (tbTailNumber.Text = "")
                If bError Then
                    sz = """FN/Reg"" selector indicates ATC is to use registration (tail) number, but none has been specified"
                End If
            Else
                If rbF.Checked Then
                    lgTNG.UseFN = 1
                    ' In multi-edit this reads the flight numbers already stored on each selected
                    ' leg, not the one typed in the box. A value of 0 or -1 counts as missing.
                    If fDOW_Loop Then
                        For i = 0 To listDOW.Count - 1
                            If listLG_Main(listDOW(i)).FN = 0 Or _
                               listLG_Main(listDOW(i)).FN = -1 Then
                                sz = """FN/Reg"" selector indicates ATC is to use flight number, but no flight number has been specified for one or more of the selected legs"
                                bError = True
                                Exit For
                            End If
                        Next
                    Else
                        bError = (lgTNG.FN = 0 Or lgTNG.FN = -1)
                        If bError Then
                            sz = """FN/Reg"" selector indicates ATC is to use flight number, but no flight number has been specified"
                        End If
                    End If
                End If
            End If
        End If

        If Not bError Or bIgnoreErrors Then
            lbLegs.Sorted = False

            For i = 0 To listDOW.Count - 1
                dpyItem = listLG_DpyCtrl.Item(listDOW.Item(i))

                ' When the template has no day set, the new legs take the days on which this
                ' display row already has legs. Otherwise the template's days are used, passed
                ' back through AdjustForTimeZone_DOW when chkLocalTime is checked.
                bOK = AnyDay(lgTNG.DOW)
                If Not bOK Then
                    For iDOW = 0 To 6
                        bDOW(iDOW) = (dpyItem.Index_DOW(iDOW) >= 0)
                    Next
                Else
                    If chkLocalTime.Checked Then
                        bDOW = AdjustForTimeZone_DOW(lgTNG.DepTime, False, lgTNG.Orig_UTCOffset_Std, lgTNG.Orig_UTCOffset_Sum, _
                         lgTNG.DOW)
                    Else
                        For iDOW = 0 To 6
                            bDOW(iDOW) = lgTNG.DOW(iDOW)
                        Next
                    End If

                    ' Find a leg for this day
                    For iDOW = 0 To 6
                        If dpyItem.Index_DOW(iDOW) >= 0 Then
                            lgUserETA = listLG_Main.Item(dpyItem.Index_DOW(iDOW))
                            Exit For
                        End If
                    Next
                End If


                ' Weekly plans store one leg per day. iNewDays is the whole-day difference between
                ' the stored UTC departure and the same time converted back by the origin offsets,
                ' wrapped into one week. For example, a stored departure of 1500 and a converted
                ' time of 1380 give 1500 \ 1440 - 1380 \ 1440 = 1.
                If iRepeat = MINUTES_IN_WEEK Then   ' Weekly repeat
                    iTimeOff = AdjustForTimeZone_Time(lgTNG.DepTime, False, lgTNG.Orig_UTCOffset_Std, lgTNG.Orig_UTCOffset_Sum)
                    If iTimeOff >= MINUTES_IN_WEEK Then
                        iTimeOff -= MINUTES_IN_WEEK
                    ElseIf iTimeOff < 0 Then
                        iTimeOff += MINUTES_IN_WEEK
                    End If
                    iNewDays = lgTNG.DepTime \ MINUTES_IN_DAY - iTimeOff \ MINUTES_IN_DAY

                    ' Every existing leg of the row is queued for deletion. A fresh single-day
                    ' copy is inserted for each selected day, with FileRef cleared.
                    For iDOW = 0 To 6
                        If dpyItem.Index_DOW(iDOW) >= 0 Then
                            listDelete.Add(dpyItem.Index_DOW(iDOW))
                        End If

                        If bDOW(iDOW) Then
                            lgNew = MakeCopyOfLGListItem(lgTNG, iDOW + iNewDays)

                            For iDay = 0 To 6
                                lgNew.DOW(iDay) = (iDOW = iDay)
                            Next

                            lgNew.FileRef = 0
                            PutLGItemInList(listLG_Main, lgNew, -1, False, True, iRepeat)

                        End If
                    Next
                Else
                    ' Non-weekly repeats store a single leg, placed at the row's first index.
                    PutLGItemInList(listLG_Main, lgTNG, dpyItem.Index_DOW(0), False, True, iRepeat)
                End If

            Next

            ' Removing from the highest index down keeps the indices still waiting valid. For
            ' example, with indices 2 and 5 queued, index 5 goes first, so index 2 still points at
            ' the same leg.
            listDelete.Sort()
            For iDOW = listDelete.Count - 1 To 0 Step -1
                listLG_Main.RemoveAt(listDelete.Item(iDOW))
            Next

            ' The display list is rebuilt from the sorted main list, so any display index held
            ' before this point is no longer valid.
            listLG_Main.Sort(New LGListItem.Compare_DepTime)
            MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, bConsolidate)
            LGListChanged(1, True, iIndex)

            EnableTimeZoneSelection()
        End If

        ' Clearing the edited flag before EnableLegSaveButtons runs disables the Save Leg button.
        If Not bError Or bIgnoreErrors Then
            bLegEdited = False
            EnableLegSaveButtons()
        End If

        ' The message may be an error or only a neighbour-overlap warning. Either way it is
        ' suppressed when errors are ignored.
        If sz <> "" And Not bIgnoreErrors Then
            MsgBox(sz)
        End If

        Return Not bError

    End Function

    ''' <summary>
    ''' Returns True when the caller may go on and reload the editor. Nothing needs saving when the
    ''' list is unchanged, empty, or holds one leg with no destination. Answering No falls through
    ''' to True without saving. When saving is not possible, fUnable True discards the changes and
    ''' returns True, and otherwise the user chooses.
    ''' </summary>
    Friend Function SaveCurrentChanges(ByVal fUnable As Boolean, ByVal bSaveOnly As Boolean) As Boolean
        Dim sz As String
        Dim iItem As Integer
        Dim bCancel As Boolean, bOK As Boolean
        Dim iCount As Integer = listLG_Main.Count
        Dim sDlg As String = ""
        Dim bNoSave As Boolean = Not bLGListChanged Or iCount = 0
        Dim sMsg As String
        Dim iYNC As MsgBoxResult

        If bNoSave = False Then
            bNoSave = iCount = 1 AndAlso listLG_Main.Item(0).Dest_ICAO = ""
        End If

        If Not bNoSave Then
            If bSaveOnly Then
                sMsg = "The flight plan in the editor has been changed."
            Else
                sMsg = "In order to perform this function, AI Flight Planner must " & _
                        "re-load the currently-selected flight plan into the editor.  " & _
                        "However, changes have been made to the version currently in the editor."
            End If
            ' The user is asked only if both a flight plan save button and the leg save button are
            ' enabled.
            If (btnFPSave.Enabled Or btnFPAdd.Enabled) AndAlso btnLegSave.Enabled Then ' Ask
                iYNC = MsgBox(sMsg & "  Do you wish to save those changes?", MsgBoxStyle.YesNoCancel)
                If iYNC = MsgBoxResult.Cancel Then
                    Return False
                ElseIf iYNC = MsgBoxResult.Yes Then
                    ' Save leg in editor to leg's place in list
                    iCount = GetLGListIndex_Item(listLG_Main, currentLG)
                    bCancel = iCount = -1
                    If bCancel Then
                        sDlg = "The leg in the editor has been removed from the Leg List."
                    Else
                        ' The editor leg is saved only when it was edited. A failed leg save skips
                        ' the flight plan save.
                        bCancel = bLegEdited AndAlso Not SaveLeg(iCount, False)
                    End If

                    ' SaveFP receives 1 as its second argument when no flight plan is loaded, and
                    ' 0 otherwise.
                    iItem = If(currentFP Is Nothing, 1, 0)
                    If Not bCancel Then
                        bCancel = Not SaveFP(FormatFPforSave(False), iItem)
                    End If

                    ' A failed save is reported here, and the function then returns False.
                    If bCancel Then
                        sz = sDlg & "  The changes could not be saved."
                        MsgBox(sz)
                        Return False
                    End If
                End If
            Else
                bOK = fUnable
                sMsg &= "  Unfortunately, the Leg List is not in a condition to be saved " & _
                        "or there is not sufficient leg data for a valid flight plan.  "
                If bOK Then
                    MsgBox(sMsg & "The changes will be lost.")
                    ' The legs are cleared, and then ClearBaseData resets the aircraft, repeat,
                    ' and leg fields.
                    ClearLegListItem(-1)
                    ClearBaseData()
                Else
                    bOK = (MsgBox(sMsg & "Do you wish to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                End If
                Return bOK
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the origin airport for display row iDpy, taken as the destination of the row before
    ''' it with wrap-around. An out-of-range index gives an empty string. With one row or none, the
    ''' origin is the starting airport, or failing that the first leg's destination.
    ''' </summary>
    Friend Function GetOrigAP(ByVal iDpy As Integer) As String
        Dim lgSel, lgPrev As ListLG.LGListItem, s As String
        Dim iDpyPrev As Integer, iDay As Integer
        Dim iOffset As Integer

        Dim bDOW_Sel() As Boolean = {False, False, False, False, False, False, False}

        GetOrigAP = ""

        If listLG_DpyCtrl.Count > 1 Then
            If (iDpy >= 0) And (iDpy < listLG_DpyCtrl.Count) Then
                ' For example, with 5 rows, row 0 looks at row (0 - 1 + 5) Mod 5 = 4.
                iDpyPrev = (iDpy - 1 + listLG_DpyCtrl.Count) Mod listLG_DpyCtrl.Count ' Deal with wrap index
                lgSel = listLG_DpyCtrl.Item(iDpy)

                ' In consolidated mode the search walks backwards to the first row with a leg on
                ' one of the checked days. It pairs each checked day with the row's day counter,
                ' which starts on Sunday for rows above the selection and on Saturday for a row
                ' reached by wrapping.
                If bConsolidate Then
                    bDOW_Sel = GetDOWFromChk()
                    Do While iDpyPrev <> iDpy
                        lgPrev = listLG_DpyCtrl.Item(iDpyPrev)  ' Get first leg before that selected
                        iOffset = If(iDpyPrev < iDpy, 0, 6)
                        For iDay = 0 To 6
                            If bDOW_Sel(iDay) And lgPrev.Index_DOW(iOffset) >= 0 Then
                                Exit For
                            End If
                            iOffset += 1  ' Begin at prev SAT
                            If iOffset > 6 Then
                                iOffset = 0
                            End If
                        Next
                        If iDay <= 6 Then
                            Exit Do
                        End If
                        iDpyPrev -= 1
                        If iDpyPrev < 0 Then
                            iDpyPrev = listLG_DpyCtrl.Count - 1
                        End If
                    Loop
                End If

                ' If no row matched, the search fell back to the selection itself, so the row
                ' directly above it is used, wrapping to the last row.
                If iDpyPrev = iDpy Then ' Prevent possibility of infinite loop
                    iDpyPrev = iDpy - 1
                End If
                If iDpyPrev = -1 Then
                    iDpyPrev = listLG_DpyCtrl.Count - 1
                End If
                GetOrigAP = ValidateAirport(listAP_Main, GetAirportDes_ICAO( _
                                            listLG_DpyCtrl.Item(iDpyPrev).Dest_ICAO, False), _
                                            False, False, False, fTargetFSVer, True)
            End If
        Else
            s = sStartsAtAirport_ICAO
            If s = "" And listLG_Main.Count > 0 Then
                s = listLG_Main.Item(0).Dest_ICAO
            End If
            GetOrigAP = GetAirportDes_ICAO(s, True)
        End If

    End Function

    ''' <summary>
    ''' Sets the repeat radio button whose period equals nRepeat, or all of them when nRepeat is -2.
    ''' An unmatched value changes nothing. The return value is always True.
    ''' </summary>
    Private Function ChkRepeat(ByVal bCheck As Boolean, ByVal nRepeat As Integer) As Boolean

        If nRepeat = MINUTES_IN_WEEK Or nRepeat = -2 Then
            rbWeek.Checked = bCheck
        End If

        If nRepeat = MINUTES_IN_DAY Or nRepeat = -2 Then
            rb24Hr.Checked = bCheck
        End If

        If nRepeat = MINUTES_IN_HALFDAY Or nRepeat = -2 Then
            rb12Hr.Checked = bCheck
        End If

        If nRepeat = MINUTES_IN_8HOURS Or nRepeat = -2 Then
            rb8Hr.Checked = bCheck
        End If

        If nRepeat = MINUTES_IN_6HOURS Or nRepeat = -2 Then
            rb6Hr.Checked = bCheck
        End If

        If nRepeat = MINUTES_IN_4HOURS Or nRepeat = -2 Then
            rb4Hr.Checked = bCheck
        End If

        If nRepeat = MINUTES_IN_2HOURS Or nRepeat = -2 Then
            rb2Hr.Checked = bCheck
        End If

        If nRepeat = MINUTES_IN_HOUR Or nRepeat = -2 Then
            rb1Hr.Checked = bCheck
        End If

        Return True

    End Function

    ''' <summary>
    ''' The buttons are tested in a fixed order, and the first one checked wins. When none is
    ''' checked the result is 0.
    ''' </summary>
    Public Function GetRepeatFromChk() As Integer

        If rbWeek.Checked Then
            Return MINUTES_IN_WEEK
        End If

        If rb1Hr.Checked Then
            Return MINUTES_IN_HOUR
        End If

        If rb2Hr.Checked Then
            Return MINUTES_IN_2HOURS
        End If

        If rb4Hr.Checked Then
            Return MINUTES_IN_4HOURS
        End If

        If rb6Hr.Checked Then
            Return MINUTES_IN_6HOURS
        End If

        If rb8Hr.Checked Then
            Return MINUTES_IN_8HOURS
        End If

        If rb12Hr.Checked Then
            Return MINUTES_IN_HALFDAY
        End If

        If rb24Hr.Checked Then
            Return MINUTES_IN_DAY
        End If

        Return 0

    End Function

    ''' <summary>
    ''' nDay runs from 0 for Sunday to 6 for Saturday, and -1 applies bCheck to all seven boxes.
    ''' </summary>
    Private Sub ChkDOWFromDay(ByVal bCheck As Boolean, ByVal nDay As Integer)

        If nDay = 0 Or nDay = -1 Then
            chkSun.Checked = bCheck
        End If

        If nDay = 1 Or nDay = -1 Then
            chkMon.Checked = bCheck
        End If

        If nDay = 2 Or nDay = -1 Then
            chkTue.Checked = bCheck
        End If

        If nDay = 3 Or nDay = -1 Then
            chkWed.Checked = bCheck
        End If

        If nDay = 4 Or nDay = -1 Then
            chkThu.Checked = bCheck
        End If

        If nDay = 5 Or nDay = -1 Then
            chkFri.Checked = bCheck
        End If

        If nDay = 6 Or nDay = -1 Then
            chkSat.Checked = bCheck
        End If

    End Sub

    ''' <summary>
    ''' Accumulates a day code across calls. The caller starts nDay at -2, meaning no day yet. The
    ''' first checked box stores its day, and any later checked box turns the code into -1, meaning
    ''' several days. For example, Monday then Wednesday gives 1 and then -1. An unchecked box
    ''' leaves the code as it was.
    ''' </summary>
    Private Function DOW_Checked(ByRef chk As CheckBox, ByRef nDay As Integer, ByVal nDOW As Integer) As Integer

        If chk.Checked Then
            If nDay = -2 Then
                nDay = nDOW
            Else
                nDay = -1  ' An "all-inclusive" code
            End If
        End If

        Return nDay

    End Function

    Friend Function GetDOWFromChk() As Boolean()
        Dim b(6) As Boolean

        b(0) = chkSun.Checked
        b(1) = chkMon.Checked
        b(2) = chkTue.Checked
        b(3) = chkWed.Checked
        b(4) = chkThu.Checked
        b(5) = chkFri.Checked
        b(6) = chkSat.Checked
        Return b

    End Function

    ''' <summary>
    ''' Marks the base data as changed and refreshes the leg list without changing the selection.
    ''' </summary>
    Private Sub BaseDataChanged()

        bBaseDataChanged = True
        LGListChanged(0, False, -2)

    End Sub

    ''' <summary>
    ''' The order matters: the flight plan and starting airport are dropped before the legs are
    ''' cleared, and the list refresh comes last so it sees the empty state.
    ''' </summary>
    Private Sub ClearBaseData()

        ClearListSelection_AC()
        tbTailNumber.Text = ""
        ChkRepeat(False, -2)
        bCurrentFPWeekRepeat = False
        currentFP = Nothing
        sStartsAtAirport_ICAO = ""
        ClearLegData()
        ClearLegListItem(-1)
        LGListChanged(-2, True, -2)

    End Sub

    Private Sub ClearLegListItem(ByVal iIndex As Integer)

        ' A negative index clears both lists. Otherwise the leg leaves the main list only; the
        ' caller rebuilds the display list, which may hold fewer (consolidated) rows.
        If iIndex >= 0 Then
            listLG_Main.RemoveAt(iIndex)
        Else
            listLG_Main.Clear()
            listLG_DpyCtrl.Clear()
        End If
        ' After this the editor no longer refers to any list position.
        bLegEdited = False
        iLegInEditor = -1

    End Sub

    Private Sub ClearLegData()

        ' The level box goes back to "1", not to blank. This keeps EnableLegFields' requirement of
        ' a non-blank level met.
        tbLevel.Text = "1"
        tbFN.Text = ""
        tbDepTime.Text = ""
        tbOrig.Text = ""
        tbDest.Text = ""
        tbUserETA.Text = ""
        tbAlt.Text = ""
        chkTNG.Checked = False
        rbF.Checked = False
        rbR.Checked = False
        ChkDOWFromDay(False, -1)
        GetLegDistanceAndETA(False)

    End Sub

    Private Sub EnableSaveFPControls()
        Dim iIndex As Integer = listLG_Main.Count
        ' Adding or inserting a flight plan needs the leg in the editor to have a destination.
        ' Saving also needs a loaded plan and a change to the legs or the base data.
        Dim bFlag As Boolean = currentLG.Dest_ICAO <> ""

        btnFPAdd.Enabled = bFlag

        btnFPInsert.Enabled = (CheckMultiFPListItemsSelected(False) <> -1) AndAlso bFlag

        btnFPSave.Enabled = bFlag AndAlso (Not currentFP Is Nothing) AndAlso (bLGListChanged Or bBaseDataChanged)

    End Sub

    Private Sub EnableAllDOW(ByVal bEnable As Boolean)

        lblDOW.Enabled = bEnable
        chkSun.Enabled = bEnable
        chkMon.Enabled = bEnable
        chkTue.Enabled = bEnable
        chkWed.Enabled = bEnable
        chkThu.Enabled = bEnable
        chkFri.Enabled = bEnable
        chkSat.Enabled = bEnable

    End Sub

    Private Sub EnableBaseFields()

        ' Base fields are usable only once the display list has rows. The tail number also needs
        ' an aircraft chosen.
        bBaseFieldsEnabled = (listLG_DpyCtrl.Count > 0)

        tbLevel.Enabled = bBaseFieldsEnabled
        lblLevel.Enabled = bBaseFieldsEnabled

        tbTailNumber.Enabled = bBaseFieldsEnabled AndAlso cbAC.SelectedIndex <> -1
        lblTailNumber.Enabled = bBaseFieldsEnabled AndAlso cbAC.SelectedIndex <> -1

        rbIFR.Enabled = bBaseFieldsEnabled
        rbVFR.Enabled = bBaseFieldsEnabled

        rb1Hr.Enabled = bBaseFieldsEnabled
        rb2Hr.Enabled = bBaseFieldsEnabled
        rb4Hr.Enabled = bBaseFieldsEnabled
        rb6Hr.Enabled = bBaseFieldsEnabled
        rb8Hr.Enabled = bBaseFieldsEnabled
        rb12Hr.Enabled = bBaseFieldsEnabled
        rb24Hr.Enabled = bBaseFieldsEnabled
        rbWeek.Enabled = bBaseFieldsEnabled

    End Sub

    Private Sub EnableLegFields()
        Dim fOK As Boolean = rb1Hr.Checked Or rb2Hr.Checked Or rb4Hr.Checked Or rb6Hr.Checked Or _
                             rb8Hr.Checked Or rb12Hr.Checked Or rb24Hr.Checked

        ' Leg fields need the base fields enabled, a level, a repeat period, IFR or VFR, and an
        ' aircraft. The day boxes are usable only for weekly repeats.
        bLegFieldsEnabled = (bBaseFieldsEnabled AndAlso tbLevel.Text.Trim <> "" AndAlso _
                             (fOK Or rbWeek.Checked) AndAlso (rbVFR.Checked Or rbIFR.Checked) AndAlso _
                             cbAC.SelectedIndex <> -1)
        rbF.Enabled = bLegFieldsEnabled
        rbR.Enabled = bLegFieldsEnabled

        lblCallSign.Enabled = bLegFieldsEnabled

        tbFN.Enabled = bLegFieldsEnabled
        lblFN.Enabled = bLegFieldsEnabled

        tbDepTime.Enabled = bLegFieldsEnabled
        lblDepTime.Enabled = bLegFieldsEnabled

        tbUserETA.Enabled = bLegFieldsEnabled
        lblArrTime.Enabled = bLegFieldsEnabled

        tbDest.Enabled = bLegFieldsEnabled
        lblDest.Enabled = bLegFieldsEnabled

        tbOrig.Enabled = bLegFieldsEnabled
        lblOrig.Enabled = bLegFieldsEnabled

        tbAlt.Enabled = bLegFieldsEnabled
        lblAlt.Enabled = bLegFieldsEnabled

        chkTNG.Enabled = bLegFieldsEnabled
        lblTNG.Enabled = bLegFieldsEnabled

        EnableAllDOW(bLegFieldsEnabled AndAlso rbWeek.Checked)
    End Sub

    Private Sub EnableConsControls()
        ' Consolidation is offered only for weekly repeats.
        Dim bFlag As Boolean = rbWeek.Checked

        chkConsolidate.Enabled = bFlag
        lblCons1.Enabled = bFlag
        lblCons2.Enabled = bFlag

    End Sub

    Private Sub EnableLegSaveButtons()

        ' Save Leg needs exactly one selected row with unsaved edits, a call sign source with its
        ' value, a departure, a destination, a computed or user ETA, an altitude, and at least one
        ' day when the repeat is weekly.
        btnLegSave.Enabled = (bLegFieldsEnabled AndAlso (lbLegs.SelectedIndices.Count = 1) AndAlso bLegEdited AndAlso _
                ( _
                ((rbF.Checked AndAlso tbFN.Text.Trim <> "") Or (rbR.Checked AndAlso tbTailNumber.Text.Trim <> "")) AndAlso _
                 tbDepTime.Text.Trim <> "" AndAlso tbDest.Text.Trim <> "" AndAlso _
                 (tbETA.Text.Trim <> "" Or tbUserETA.Text.Trim <> "") AndAlso _
                 (Not rbWeek.Checked Or chkSun.Checked Or chkMon.Checked Or chkTue.Checked Or chkWed.Checked Or chkThu.Checked Or chkFri.Checked Or chkSat.Checked) AndAlso tbAlt.Text.Trim <> "" _
                ))

        ' Update Selected needs several rows selected, or a selected row other than the one in the
        ' editor, plus at least one non-blank field to apply.
        btnUpdateSelectedLegs.Enabled = (bLegFieldsEnabled AndAlso ( _
            (lbLegs.SelectedIndices.Count > 1) _
            Or (iLegInEditor >= 0 And lbLegs.SelectedIndex <> iLegInEditor) _
            ) AndAlso ( _
            ((rbF.Checked And tbFN.Text.Trim <> "") Or (rbR.Checked AndAlso tbTailNumber.Text.Trim <> "")) _
            OrElse tbDepTime.Text.Trim <> "" OrElse tbDest.Text.Trim <> "" OrElse _
                 tbUserETA.Text.Trim <> "" OrElse _
                (chkSun.Checked Or chkMon.Checked Or chkTue.Checked Or chkWed.Checked Or chkThu.Checked Or chkFri.Checked Or chkSat.Checked) OrElse tbAlt.Text.Trim <> "" _
            ))

    End Sub

    ''' <summary>
    ''' The lists are rebuilt before ParseLeg runs. The origin is computed last because GetOrigAP
    ''' reads the rebuilt display list.
    ''' </summary>
    Private Sub RefreshAll()

        FPListChanged(0, True, lbFP.SelectedIndex)
        ACListChanged(0, True, cbAC.SelectedIndex)
        APListChanged(0, True, lbAP.SelectedIndex)
        MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, chkConsolidate.Checked)
        LGListChanged(0, True, lbLegs.SelectedIndex)
        ParseLeg()
        tbOrig.Text = GetOrigAP(lbLegs.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Copies the FS9 choice to the matching radio button on the main panel.
    ''' </summary>
    Private Sub chkFS9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFS9.Click
        My.Forms.Main_Panel.rbFS9.Checked = True
    End Sub

#End Region

End Class
