Partial Class FPEditor

#Region " Title bar "
    ''' <summary>
    ''' Keeps the file name (or "(Merged Files)") in sCurrentFPFile_TitleBar, so a later call with
    ''' that stored value gives the same title.
    ''' </summary>
    Friend Shared Sub SetTitleBar(ByVal sPath As String, ByVal bMerge As Boolean)
        If bMerge Then
            sCurrentFPFile_TitleBar = "(Merged Files)"
        Else
            sCurrentFPFile_TitleBar = GetLastPathElement(sPath)
        End If
        If Not frmFPEditor Is Nothing Then
            frmFPEditor.Text = AIFP_TITLE & If(sCurrentFPFile_TitleBar <> "", " - " & sCurrentFPFile_TitleBar, "")
        End If
    End Sub
#End Region

#Region " Leg editor "
    ''' <summary>
    ''' Distance and duration from tbOrig/tbDest and the selected aircraft's cruise speed; the ETA
    ''' (destination time, "+1" style like the Leg List) only when bCalcETA is True.
    ''' </summary>
    Friend Shared Sub GetLegDistanceAndETA(ByVal bCalcETA As Boolean)
        Dim dde As DDE
        Dim sOrig, sDest As String
        Dim bHasUTCOffset As Boolean
        Dim nOrig_Std, nOrig_Sum, nDest_Std, nDest_Sum As Integer
        Dim nRepeat, nDep As Integer

        If frmFPEditor Is Nothing Then Exit Sub
        With frmFPEditor
            sOrig = GetAirportICAO(.tbOrig.Text)
            sDest = GetAirportICAO(.tbDest.Text)
            GetUTCOffsets_ICAO(listAP_Main, sOrig, bHasUTCOffset, nOrig_Std, nOrig_Sum)
            GetUTCOffsets_ICAO(listAP_Main, sDest, bHasUTCOffset, nDest_Std, nDest_Sum)
            ' A repeat of zero or less is handled as daily, as in the Leg List drawing.
            nRepeat = .GetRepeatFromChk()
            If nRepeat <= 0 Then nRepeat = MINUTES_IN_DAY
            ' The typed departure is local (or zone) time; CalcDDE works in UTC, as SaveLeg stores it.
            nDep = TimeValue(.tbDepTime.Text.Trim, nRepeat)
            If nDep <> -2500 Then nDep = NormalizeTime(AdjustForTimeZone_Time(nDep, True, nOrig_Std, nOrig_Sum), nRepeat)
            dde = CalcDDE(sOrig, sDest, .GetACListItem_Selected().Cruise, nDep)

            .tbDist.Text = If(dde.Dist > 0, dde.Dist.ToString, "")
            ' "h:mm", the form SaveLeg reads back when no ETA is typed.
            .tbDuration.Text = If(dde.Duration > 0, (dde.Duration \ 60).ToString & ":" & (dde.Duration Mod 60).ToString("00"), "")
            If bCalcETA AndAlso dde.Duration > 0 Then
                .tbETA.Text = FormatTime(nDep, dde.Duration, nDest_Std, nDest_Sum, nRepeat, False, nOrig_Std, nOrig_Sum)
            Else
                .tbETA.Text = ""
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fills the leg boxes from the selected Leg List item (blank when none) and makes it the leg
    ''' in the editor.
    ''' </summary>
    Private Sub ParseLeg()
        Dim leg As ListLG.LGListItem
        Dim bDOW(6) As Boolean
        Dim nIndex, nRepeat, nDay As Integer

        nIndex = lbLegs.SelectedIndex
        If nIndex >= 0 And nIndex < listLG_DpyCtrl.Count Then
            leg = listLG_DpyCtrl.Item(nIndex)
        Else
            leg = New ListLG.LGListItem
        End If
        nRepeat = GetRepeatFromChk()
        If nRepeat <= 0 Then nRepeat = MINUTES_IN_DAY

        bParsingLeg = True
        tbFN.Text = If(leg.FN > 0, leg.FN.ToString, "")
        tbDest.Text = GetAirportDes_ICAO(leg.Dest_ICAO, False)
        ' Times and days are shown in the same zone as the Leg List.
        tbDepTime.Text = FormatTime(leg.DepTime, 0, leg.Orig_UTCOffset_Std, leg.Orig_UTCOffset_Sum, nRepeat, False, 0, 0)
        If leg.IsUserETA Then
            tbUserETA.Text = FormatTime(leg.DepTime, leg.Duration, leg.Dest_UTCOffset_Std, leg.Dest_UTCOffset_Sum, nRepeat, False, leg.Orig_UTCOffset_Std, leg.Orig_UTCOffset_Sum)
        Else
            tbUserETA.Text = ""
        End If
        tbAlt.Text = If(leg.Alt <> INVALID_ALT, leg.Alt.ToString, "")
        rbF.Checked = (leg.UseFN > 0)
        rbR.Checked = (leg.UseFN = 0)
        chkTNG.Checked = leg.TNG
        If rbWeek.Checked Then
            For nDay = 0 To 6
                bDOW(nDay) = (leg.Index_DOW(nDay) >= 0)
            Next
            bDOW = AdjustForTimeZone_DOW(leg.DepTime, False, leg.Orig_UTCOffset_Std, leg.Orig_UTCOffset_Sum, bDOW)
            For nDay = 0 To 6
                ChkDOWFromDay(bDOW(nDay), nDay)
            Next
        Else
            ChkDOWFromDay(rb24Hr.Checked, -1)
        End If
        ' The day boxes are set first because GetOrigAP reads them in consolidated view.
        tbOrig.Text = GetOrigAP(nIndex)
        GetLegDistanceAndETA(True)
        bParsingLeg = False

        currentLG = GetLGListItem_DpyCtrl(nIndex)
        iLegInEditor = nIndex
        bLegEdited = False
        EnableLegSaveButtons()
    End Sub

    ''' <summary>
    ''' True when the leg in the editor has no unsaved edits or the user lets them go. On False the
    ''' callers keep the previous leg, so the edits can still be saved with "Save Edits".
    ''' </summary>
    Private Function OKforNewLeg() As Boolean
        If Not bLegEdited Then Return True
        If MsgBox("The leg in the editor has been changed.  Do you wish to discard those changes?", _
                  MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return False
        bLegEdited = False
        Return True
    End Function
#End Region

#Region " Flight plan "
    ''' <summary>
    ''' Loads currentFP into the editor, or the plan selected in lbFP when there is no current plan.
    ''' </summary>
    Private Sub GetCurrentFP()
        If currentFP Is Nothing AndAlso lbFP.SelectedIndex >= 0 Then currentFP = listFP_Main(lbFP.SelectedIndex)
        ' Comment lines and the empty start-up plan have no legs to load.
        If currentFP IsNot Nothing AndAlso currentFP.Legs.Count > 0 Then MoveFPtoLegList()
    End Sub

    ''' <summary>
    ''' Builds a plan from the base fields and listLG_Main. Both callers (True from the FP
    ''' buttons, False from SaveCurrentChanges) get the same result.
    ''' </summary>
    Private Function FormatFPforSave(ByVal bX As Boolean) As ListFP.FPListItem
        Dim fp As New ListFP.FPListItem
        Dim leg As ListFP.FPListItem.Leg

        fp.ACRefNo = GetACListItem_Selected().RefNo
        fp.ACReg = tbTailNumber.Text.Trim
        fp.Level = MakeInt(tbLevel.Text, "")
        fp.Repeat = GetRepeatFromChk()
        fp.IFR = If(rbIFR.Checked, 1, If(rbVFR.Checked, 0, -1))
        For Each lg As ListLG.LGListItem In listLG_Main
            leg = New ListFP.FPListItem.Leg
            leg.DepTime = lg.DepTime
            leg.ArrTime = lg.ArrTime
            leg.Duration = lg.Duration
            leg.Dest_ICAO = lg.Dest_ICAO
            leg.Dest_IATA = lg.Dest_IATA
            leg.Dest_HasUTCOffset = lg.Dest_HasUTCOffset
            leg.Dest_UTCOffset_Std = lg.Dest_UTCOffset_Std
            leg.Dest_UTCOffset_Sum = lg.Dest_UTCOffset_Sum
            leg.FN = lg.FN
            leg.UseFN = lg.UseFN
            leg.TNG = lg.TNG
            leg.Alt = lg.Alt
            fp.Legs.Add(leg)
        Next
        Return fp
    End Function

    ''' <summary>
    ''' nAction is PutFPItemInList's mode at the position of the plan being edited: 1 inserts, 0
    ''' replaces, and -1 (or no plan being edited) appends. Hard errors reject the plan; warnings
    ''' ask. The saved plan becomes currentFP.
    ''' </summary>
    Private Function SaveFP(ByVal fp As ListFP.FPListItem, ByVal nAction As Integer) As Boolean
        Dim listReport As New List(Of String)
        Dim sMsg As String = ""
        Dim nIndex As Integer = -1

        If Not ValidateFP(fp, listAC_Main, listAP_Main, fTargetFSVer, 0, listReport, Nothing, Nothing, True, True) Then
            AddListToString(listReport, sMsg)
            If Not fp.Valid Then
                MsgBox(sMsg & vbCrLf & vbCrLf & "The flight plan has not been saved.")
                Return False
            End If
            If MsgBox(sMsg & vbCrLf & vbCrLf & "Do you wish to save anyway?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return False
        End If

        If nAction >= 0 Then nIndex = ListFP.GetFPListIndex_Item(listFP_Main, currentFP)
        ListFP.PutFPItemInList(listFP_Main, fp, nIndex, nAction, True, True)
        currentFP = fp
        Return True
    End Function

    ''' <summary>
    ''' Puts currentFP into the base fields and the Leg List, with the change flags cleared.
    ''' </summary>
    Private Sub MoveFPtoLegList()
        Dim fp As ListFP.FPListItem = currentFP

        ClearBaseData()
        currentFP = fp
        SelectACListItem_RefNo(fp.ACRefNo)
        tbTailNumber.Text = fp.ACReg
        tbLevel.Text = fp.Level.ToString
        ChkRepeat(True, fp.Repeat)
        bCurrentFPWeekRepeat = (fp.Repeat = MINUTES_IN_WEEK)
        rbIFR.Checked = (fp.IFR = 1)
        rbVFR.Checked = (fp.IFR = 0)
        bBaseDataChanged = False

        MakeLegList(listLG_Main, fp, listAC.GetACListItem_RefNo(listAC_Main, fp.ACRefNo).Cruise)
        MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, chkConsolidate.Checked)
        LGListChanged(-1, True, 0)
        ParseLeg()
    End Sub
#End Region

End Class
