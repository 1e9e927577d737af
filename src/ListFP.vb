' Keeps flight plans as FPListItem objects, each a header (aircraft number, registration, level,
' repeat period, IFR flag) plus an ordered list of legs whose times are minutes inside the repeat
' period. Plans are found by identity, added or replaced after validation and airport lookups,
' deleted, renumbered, printed as comma text or tabular text, and shifted in bulk: by whole days,
' by cruise-speed ETAs, by minimum sit time, or by clock offsets. Each leg departs from the
' previous leg's destination, and leg 0 departs from the last leg's destination. Most mutators
' finish by calling FPEditor.FPListChanged so the editor view refreshes.
Option Explicit On
Option Strict On

Imports VB = Microsoft.VisualBasic

Module ListFP
  ''' <summary>
  ''' Clone is MemberwiseClone, so a clone shares the same Legs list and Leg objects with the
  ''' original.
  ''' </summary>
  Class FPListItem
    Implements System.ICloneable
    ''' <summary>
    ''' An ACRefNo of -1 makes listFP_ToString print only ACReg; only plans above 0 are touched by
    ''' the day, ETA, ETD and offset adjusters.
    ''' </summary>
    Public ACRefNo As Integer = 0
    Public ACReg As String = ""
    Public Level As Integer = 0
    ''' <summary>
    ''' Period in minutes that all leg times wrap within; 10080 is printed as "Week", other values
    ''' as whole hours, e.g. 1440 gives "24Hr".
    ''' </summary>
    Public Repeat As Integer = 0
    Public IFR As Integer = 0    ' 1 = IFR
    ''' <summary>
    ''' Match_FP compares legs by reference, so two plans with equal but separate Leg objects do not
    ''' match.
    ''' </summary>
    Public Legs As New List(Of Leg)
    Public Valid As Boolean = False
    Public Cruise As Double
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone
    End Function
    ''' <summary>
    ''' DepTime and ArrTime are minutes modulo the owning plan's Repeat.
    ''' </summary>
    Class Leg
      Public DepTime As Integer
      Public Dest_ICAO As String = ""
      Public Dest_IATA As String = ""
      Public Duration As Integer = 0
      ''' <summary>
      ''' -2500 means no time; listFP_ToString prints an empty field for it, and it also checks
      ''' DepTime against the same value.
      ''' </summary>
      Public ArrTime As Integer = -2500
      Public FN As Integer = 0
      Public TNG As Boolean = False
      ''' <summary>
      ''' -1000 means no altitude; other values print zero-padded to three digits.
      ''' </summary>
      Public Alt As Integer = -1000
      ''' <summary>
      ''' 1 prints "F", 0 prints "R", any other value prints no field at all.
      ''' </summary>
      Public UseFN As Integer = -1
      ''' <summary>
      ''' Filled by GetUTCOffset_ICAO in AddFPItemToList; these offsets also serve as the next leg's
      ''' departure offsets.
      ''' </summary>
      Public Dest_HasUTCOffset As Boolean = False
      Public Dest_UTCOffset_Std As Integer = 0
      Public Dest_UTCOffset_Sum As Integer = 0
    End Class
  End Class

  ''' <summary>
  ''' Scans from the end, so with duplicates the highest index is returned; -1 when fp is Nothing or
  ''' nothing matches.
  ''' </summary>
  Friend Function GetFPListIndex_Item(ByRef listFP As List(Of FPListItem), ByRef fp As FPListItem) As Integer
    If fp IsNot Nothing Then
      For i As Integer = listFP.Count - 1 To 0 Step -1
        If Match_FP(listFP.Item(i), fp) Then Return i
      Next
    End If
    Return -1
  End Function

  ''' <summary>
  ''' Cruise and Valid are not compared; two plans match only if the header fields agree and every
  ''' leg is the very same object.
  ''' </summary>
  Friend Function Match_FP(ByRef fp As FPListItem, ByRef fpRef As FPListItem) As Boolean
    If fp IsNot Nothing And fpRef IsNot Nothing Then
      With fp
        Dim n As Integer = .Legs.Count
        If fpRef.ACRefNo = .ACRefNo AndAlso fpRef.ACReg = .ACReg _
        AndAlso fpRef.Level = .Level AndAlso fpRef.Repeat = .Repeat _
        AndAlso fpRef.IFR = .IFR AndAlso fpRef.Legs.Count = n Then
          Dim i As Integer
          For i = n - 1 To 0 Step -1
            If Not Object.ReferenceEquals(fpRef.Legs.Item(i), fp.Legs.Item(i)) Then
              Exit For
            End If
          Next
          ' i ends at -1 only when no Exit For ran; with zero legs the For sets i to -1 at once,
          ' so two leg-less plans with equal headers match.
          Return i < 0
        End If
      End With
    End If
    Return False
  End Function

  Friend Function AddFPItemToList(ByRef fp As FPListItem, ByRef listFP As List(Of FPListItem), _
                                  ByRef listAC As List(Of listAC.ACListItem), ByRef listAP As List(Of listAP.APListItem), _
                                  ByVal iIndex As Integer, _
                                  ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String), _
                                  ByRef listNewACRefNo As List(Of String), _
                                  ByVal bUpdateList As Boolean, _
                                  ByVal nFP As Integer, ByRef listReport As List(Of String), ByVal bReportMissingAPs As Boolean) As Boolean
    ' bCorrected is True when ValidateFP returned False, and that value is what this function
    ' returns.
    Dim bCorrected = Not ValidateFP(fp, listAC, listAP, -1, nFP, listReport, listUsedACs, listUsedAPs, bReportMissingAPs, bUpdateList)
    For j As Integer = 0 To fp.Legs.Count - 1
      With fp.Legs(j)
        If .Dest_ICAO <> "" Then
          If AIFP2.listAP.GetAPListIndex_ICAO(Common.listAP_Main, .Dest_ICAO) < 0 Then
          End If
          ' Offsets and IATA code are refreshed for every leg with a destination, overwriting
          ' whatever the caller set.
          GetUTCOffset_ICAO(.Dest_ICAO, .Dest_UTCOffset_Std, .Dest_UTCOffset_Sum, .Dest_HasUTCOffset)
          .Dest_IATA = GetAirportIATA_ICAO(.Dest_ICAO)
        End If
      End With
    Next
    ' CInt(True) is -1 in VB, so fMode is -1 or 0 and never positive: a valid iIndex replaces that
    ' entry and -1 appends.
    PutFPItemInList(listFP, fp, iIndex, CInt(iIndex = -1), True, bUpdateList)
    Return bCorrected
  End Function

  ''' <summary>
  ''' Returns the index the item now sits at, or -1 when iIndex is at or beyond Count, e.g. Count 5
  ''' and iIndex 5 gives -1 with the list unchanged.
  ''' </summary>
  Friend Function PutFPItemInList(ByRef listFP As List(Of FPListItem), ByRef fp As FPListItem, ByVal iIndex As Integer, _
                                                            ByVal fMode As Integer, ByVal bSelect As Boolean, ByVal bUpdateList As Boolean) As Integer
    If iIndex >= 0 And iIndex < listFP.Count Then
      If fMode > 0 Then
        listFP.Insert(iIndex, fp) ' Insert (Ins)
      Else
        listFP.Item(iIndex) = fp ' Replace (Chg)
      End If
    ElseIf iIndex < 0 Then
      listFP.Add(fp)  ' Add (New)
      iIndex = listFP.Count - 1
    Else
      iIndex = -1  ' Error
    End If
    Dim iSelect As Integer = If(bSelect, iIndex, -1)
    ' The editor is notified even in the error case, with a selection index of -1.
    If bUpdateList Then FPEditor.FPListChanged(1, bUpdateList, iSelect)
    Return iIndex
  End Function

  Friend Sub DeleteFPListItem_Index(ByRef listFP As List(Of FPListItem), _
                                    ByVal iIndex As Integer, ByVal bUpdateList As Boolean)
    ' Out-of-range indexes are ignored and nothing is notified.
    If iIndex >= 0 AndAlso iIndex < listFP.Count Then
      listFP.RemoveAt(iIndex)
      FPEditor.FPListChanged(-1, bUpdateList, -1)
    End If
  End Sub

  ''' <summary>
  ''' FPListItem is a class, so nFPitem is the list's own object and the change lands in place; the
  ''' count shown is the number of plans renumbered.
  ''' </summary>
  Friend Sub SwapFPACRefNo(ByRef listFP As List(Of FPListItem), _
                           ByVal nOld As Integer, ByVal nNew As Integer, _
                           ByVal bMsg As Boolean, ByVal bUpdateList As Boolean)
    Dim n As Integer = 0
    Dim nFPitem As FPListItem
    For i = 0 To listFP.Count - 1
      If listFP(i).ACRefNo = nOld Then
        nFPitem = listFP(i)
        nFPitem.ACRefNo = nNew
        listFP(i) = nFPitem
        n += 1
      End If
    Next
    FPEditor.FPListChanged(-1, bUpdateList, -2)
    If bMsg Then VB.MsgBox(n.ToString & " AC# replacements made.")
  End Sub

  ''' <summary>
  ''' Only weekly plans are shifted; nChg is in days, e.g. DepTime 600 with nChg -1 gives (600 -
  ''' 1440 + 10080) Mod 10080 = 9240, day six. Adding 10080 keeps the result non-negative for shifts
  ''' down to -6 days. The same object is changed and returned.
  ''' </summary>
  Friend Function ChangeDayCode(ByRef fp As FPListItem, ByVal nChg As Integer) As FPListItem
    If fp.ACRefNo > 0 And fp.Repeat = 10080 Then
      nChg *= 1440
      For j = 0 To fp.Legs.Count - 1
        With fp.Legs(j)
          .DepTime = (.DepTime + nChg + 10080) Mod 10080
          .ArrTime = (.ArrTime + nChg + 10080) Mod 10080
        End With
      Next
    End If
    Return fp
  End Function

  ''' <summary>
  ''' Pass -1 for iExcept to check every plan; entries with a negative ACRefNo are skipped.
  ''' </summary>
  Friend Function AnySub24HrFPs(ByRef listFP As List(Of FPListItem), ByVal iExcept As Integer) As Boolean
    For i As Integer = 0 To listFP.Count - 1
      If i <> iExcept Then
        If listFP(i).ACRefNo >= 0 Then
          If listFP(i).Repeat < 1440 Then Return True
        End If
      End If
    Next
    Return False
  End Function

  Friend Function listFP_ToString(ByVal iIndex As Integer) As String
    ' Reads listFP_Main directly, and an index outside it yields an empty string.
    If iIndex >= 0 And iIndex < listFP_Main.Count Then
      Dim fp As FPListItem = listFP_Main.Item(iIndex)
      If fp.ACRefNo <> -1 Then
        Dim nsb As Boolean
        Dim nDayOffset_Std As Integer, nDayOffset_Sum As Integer
        listFP_ToString = "AC#" & fp.ACRefNo.ToString & ","
        Dim sReg As String = fp.ACReg
        ' A registration of "0" prints as an empty field.
        If sReg = "0" Then sReg = ""
        listFP_ToString &= sReg & "," & CStr(fp.Level) & "%,"
        If fp.Repeat = 10080 Then
          listFP_ToString &= "Week,"
          nsb = True
        Else
          listFP_ToString &= (fp.Repeat \ 60).ToString & "Hr,"
          nsb = False
        End If
        If fp.IFR = 1 Then
          listFP_ToString &= "IFR"
        ElseIf fp.IFR = 0 Then
          listFP_ToString &= "VFR"
        End If
        If fp.Legs IsNot Nothing Then
          Dim nLegs As Integer = fp.Legs.Count
          If nLegs > 0 Then
            ' Offsets start from the last leg's destination, since leg 0 departs from there.
            nDayOffset_Std = fp.Legs.Item(nLegs - 1).Dest_UTCOffset_Std
            nDayOffset_Sum = fp.Legs.Item(nLegs - 1).Dest_UTCOffset_Sum
          End If
          Dim s As String, sDes As String
          For i = 0 To nLegs - 1
            If fp.Legs.Item(i).Dest_ICAO <> "" Then
              With fp.Legs.Item(i)
                If .DepTime <> -2500 Then
                  ' Departure is formatted with the origin offsets, meaning the previous
                  ' destination's.
                  s = FormatTime(.DepTime, 0, nDayOffset_Std, nDayOffset_Sum, fp.Repeat, nsb, 0, 0) & ","
                Else
                  s = ","
                End If
                If .TNG Then s &= "TNG"
                If .ArrTime <> -2500 Then
                  ' Arrival is formatted from DepTime plus Duration with both destination and
                  ' origin offsets, so a stale Duration shows a wrong arrival even when ArrTime is
                  ' set.
                  s &= FormatTime(.DepTime, .Duration, .Dest_UTCOffset_Std, .Dest_UTCOffset_Sum, fp.Repeat, nsb, nDayOffset_Std, nDayOffset_Sum) & ","
                Else
                  s &= ","
                End If
                If .Alt <> -1000 Then
                  s &= .Alt.ToString.PadLeft(3, CChar("0")) & ","
                Else
                  s &= ","
                End If
                If .UseFN = 1 Then
                  s &= "F,"
                ElseIf .UseFN = 0 Then
                  s &= "R,"
                End If
                If .FN <> -1 Then
                  s &= .FN.ToString.PadLeft(4, CChar("0")) & ","
                Else
                  s &= ","
                End If

                ' With IATA display on, a destination lacking an IATA code is shown as "*"
                ' followed by its ICAO code.
                If bUseIATA Then
                  sDes = .Dest_IATA
                  If sDes = "" Then sDes = "*" & .Dest_ICAO
                Else
                  sDes = .Dest_ICAO
                End If
                s &= sDes
                ' Legs with an empty ICAO were skipped above and do not advance these offsets.
                nDayOffset_Std = .Dest_UTCOffset_Std : nDayOffset_Sum = .Dest_UTCOffset_Sum
                listFP_ToString &= "," & s
              End With
            End If
          Next i
        End If
      Else
        listFP_ToString = fp.ACReg
      End If
    Else
      listFP_ToString = ""
    End If
  End Function

  ''' <summary>
  ''' Expects the listFP_ToString layout: five header fields, then six fields per leg; text not
  ''' starting with "AC#" is returned unchanged.
  ''' </summary>
  Friend Function FormatFP_Tabular(ByVal sFP As String, ByVal bICAO As Boolean) As String
    If sFP.StartsWith("AC#", StringComparison.OrdinalIgnoreCase) Then
      Dim sFPs() As String = Split(sFP, ",")
      sFP = sFPs(0) & "," & sFPs(1) & "," & sFPs(2) & "," & sFPs(3) & "," & sFPs(4)
      ' The upper bound minus 5 keeps i + 5 in range, e.g. 17 fields (upper bound 16) give i = 5
      ' and 11, numbered (1) and (2) by (i + 1) \ 6.
      For i = 5 To sFPs.GetUpperBound(0) - 5 Step 6
        sFP &= vbCrLf & "(" & ((i + 1) \ 6).ToString & ")" & vbTab & sFPs(i + 0) & "," & sFPs(i + 1) & "," & sFPs(i + 2) & "," & sFPs(i + 3) & "," & sFPs(i + 4) & ","
        If bICAO Then
          sFP &= sFPs(i + 5)
        Else
          sFP &= GetAirportDes_ICAO(sFPs(i + 5), False)
        End If
      Next
    End If
    Return sFP
  End Function

  Friend Sub AdjustFSXDays()
    Dim i As Integer, nDay As Integer
    Dim sDay As String = InputBox("Please enter number of days to shift" & vbCrLf & vbCrLf & _
               "(e.g., FS9 -> FSX = -1, FSX -> FS9 = 1)" & vbCrLf & vbCrLf & _
               "Result will be treated as FS9 day-encoding")
    ' VB Mod keeps the dividend's sign, so 8 gives 1 and -8 gives -1; a result of 0 changes
    ' nothing and skips the refresh.
    nDay = MakeInt(sDay, "*") Mod 7
    If nDay <> 0 Then
      For i = 0 To listFP_Main.Count - 1
        listFP_Main.Item(i) = ChangeDayCode(listFP_Main.Item(i), nDay)
      Next i
      FPEditor.FPListChanged(1, True, -2)
    End If
  End Sub

  ''' <summary>
  ''' listIndex must be sorted ascending because membership is tested with BinarySearch; Nothing
  ''' means every plan.
  ''' </summary>
  Friend Sub AdjustETAforCruiseSpeed(ByRef listIndex As List(Of Integer))
    Dim fp As FPListItem = Nothing, leg As New FPListItem.Leg, cDDE As DDE
    Dim nCruise As Integer, nDur_Min As Integer
    Dim sDes As String
    Dim bPreserveETA_If_Later As Boolean
    bPreserveETA_If_Later = MsgBox("Preserve existing ETAs if adjusted value would be later than following departure time?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
    Dim nLimit As Integer
    If listIndex IsNot Nothing Then
      nLimit = listIndex.Count
    Else
      nLimit = listFP_Main.Count
    End If
    NewProgressBar_1(nLimit, "Adjusting ETAs", "Adjust")
    For i = listFP_Main.Count - 1 To 0 Step -1
      fp = listFP_Main.Item(i)
      If fp.ACRefNo > 0 And ((listIndex Is Nothing) OrElse listIndex.BinarySearch(i) >= 0) Then
        nCruise = listAC.GetACListItem_RefNo(listAC_Main, CInt(fp.ACRefNo)).Cruise
        ' The first leg's origin is the last leg's destination.
        sDes = fp.Legs(fp.Legs.Count - 1).Dest_ICAO
        For j = 0 To fp.Legs.Count - 1
          leg = fp.Legs(j)
          cDDE = CalcDDE(sDes, leg.Dest_ICAO, nCruise, leg.DepTime)
          ' Positive when the stored arrival is later than the computed one.
          nDur_Min = leg.ArrTime - (cDDE.ETA Mod fp.Repeat)
          ' The computed ETA wins unless preserving was chosen and the stored arrival is 0 to
          ' Repeat/2 minutes later. E.g. Repeat 1440, ArrTime 700, ETA 650 gives 50, so 700 is
          ' kept. A gap above 720 counts as an earlier time across the wrap.
          If Not bPreserveETA_If_Later Or nDur_Min < 0 Or nDur_Min > (fp.Repeat \ 2) Then
            leg.ArrTime = CInt(cDDE.ETA Mod fp.Repeat)
            leg.Duration = cDDE.Duration
          Else
            ' Adding Repeat before Mod keeps the duration positive when arrival wraps past the
            ' period end.
            leg.Duration = (leg.ArrTime + fp.Repeat - leg.DepTime) Mod fp.Repeat
          End If
          fp.Legs.Item(j) = leg
          sDes = leg.Dest_ICAO
        Next j
        listFP_Main.Item(i) = fp
        IncProgressBar_1(1)
        ' bAbort stops the loop; plans already changed keep their new times.
        If bAbort Then Exit For
      End If
    Next i
    FPEditor.FPListChanged(1, True, -2)
    CloseProgressBar_1()
  End Sub

  Friend Function AdjustETDsForSitTime(ByRef listIndex As List(Of Integer)) As List(Of Integer)
    Dim fp As New FPListItem, cDDE As DDE
    Dim nCruise As Integer, nDur_Min As Integer
    Dim sDes As String
    Dim leg As New FPListItem.Leg()
    Dim j As Integer
    Dim bPreserveETA_If_Later As Boolean
    Dim bBalked As Boolean
    Dim listFailIndex As New List(Of Integer)
    bPreserveETA_If_Later = MsgBox("Preserve existing ETAs if later?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
    Dim nLimit As Integer
    If listIndex IsNot Nothing Then
      nLimit = listIndex.Count
    Else
      nLimit = listFP_Main.Count
    End If
    NewProgressBar_1(nLimit, "Adjusting ETDs", "AdjustETD")
    For i = 0 To listFP_Main.Count - 1
      fp = listFP_Main.Item(i)
      ' Leg 0 is never moved; only departures after an arrival are checked.
      If fp.ACRefNo > 0 And ((listIndex Is Nothing) OrElse listIndex.BinarySearch(i) >= 0) Then
        bBalked = False
        nCruise = listAC.GetACListItem_RefNo(listAC_Main, CInt(fp.ACRefNo)).Cruise
        sDes = fp.Legs(0).Dest_ICAO
        For j = 1 To fp.Legs.Count - 1
          leg = fp.Legs(j)
          nDur_Min = leg.DepTime - fp.Legs(j - 1).ArrTime     ' Behind
          nDur_Min = (nDur_Min + fp.Repeat) Mod fp.Repeat
          ' A gap above half the period means the departure wrapped before the arrival. E.g.
          ' Repeat 1440, previous arrival 1430, departure 10, nETDPreset 30: gap (10 - 1430 +
          ' 1440) Mod 1440 = 20 is under 30, so departure becomes (1430 + 30) Mod 1440 = 20.
          If nDur_Min < nETDPreset Or nDur_Min > (fp.Repeat \ 2) Then 'Behind
            leg.DepTime = CInt((fp.Legs(j - 1).ArrTime + nETDPreset) Mod fp.Repeat)  'Behind
            cDDE = CalcDDE(sDes, leg.Dest_ICAO, nCruise, leg.DepTime)
            nDur_Min = leg.ArrTime - (cDDE.ETA Mod fp.Repeat)
            If Not bPreserveETA_If_Later Or nDur_Min < 0 Or nDur_Min > (fp.Repeat \ 2) Then
              leg.ArrTime = CInt(cDDE.ETA Mod fp.Repeat)
              leg.Duration = cDDE.Duration
            Else
              leg.Duration = (leg.ArrTime + fp.Repeat - leg.DepTime) Mod fp.Repeat
            End If
            ' One arrival that wraps earlier than the previous arrival is tolerated; a second one
            ' abandons this plan.
            If leg.ArrTime < fp.Legs.Item(j - 1).ArrTime Then 'Behind
              If bBalked Then Exit For
              bBalked = True
            End If
            fp.Legs.Item(j) = leg
          End If
          sDes = leg.Dest_ICAO
        Next j
        ' After a full For, j equals Count. A plan is kept only if the loop ran out and the
        ' turnaround from the last arrival to the first departure exceeds nETDPreset. Otherwise
        ' its index goes to the returned list, but legs edited earlier are shared objects and keep
        ' their edits.
        If j = fp.Legs.Count And ((fp.Legs.Item(0).DepTime - leg.ArrTime + fp.Repeat) Mod fp.Repeat) > nETDPreset Then listFP_Main.Item(i) = fp Else listFailIndex.Add(i)
        IncProgressBar_1(1)
        If bAbort Then Exit For
      End If
    Next i
    FPEditor.FPListChanged(1, True, -2)
    CloseProgressBar_1()
    Return listFailIndex
  End Function

  ''' <summary>
  ''' Every plan with ACRefNo above 0 is shifted; when a destination's offsets are known they
  ''' replace nMin_Adjust, so a plan can move by different amounts per leg.
  ''' </summary>
  Friend Sub AdjustFPTimes(ByVal nMin_Adjust As Integer)
    Dim fp As FPListItem, leg As New FPListItem.Leg, nLegs As Integer
    Dim nAdjust As Integer
    NewProgressBar_1(listFP_Main.Count, "Adjusting flight plans times", "AdjustFPTimes")
    For i = 0 To listFP_Main.Count - 1
      fp = listFP_Main.Item(i)
      If fp.ACRefNo > 0 Then
        nLegs = fp.Legs.Count - 1
        ' The first departure uses the offsets of the last leg's destination, its origin.
        leg = fp.Legs.Item(nLegs)
        If leg.Dest_HasUTCOffset Then
          ' When offsets are known, only the sign of nMin_Adjust matters. Example: Std 60, Sum 120
          ' and a negative nMin_Adjust give -60.
          If nMin_Adjust < 0 Then 'Adjusting STD back to Sum Time (Shorten route times)
            nAdjust = leg.Dest_UTCOffset_Std - leg.Dest_UTCOffset_Sum
          Else 'Adjusting Summer/Winter Time forward to STD (Lengthen time during WT)
            nAdjust = leg.Dest_UTCOffset_Sum - leg.Dest_UTCOffset_Std
          End If
        Else
          'In SUM period, STD -> Shorten, SUM -> Lower nMin_Adjust (-ve)
          'In WIN period, STD -> Lengthen, SUM -> Lower nMin_Adjust (+ve)
          nAdjust = nMin_Adjust
        End If
        For j = 0 To nLegs
          leg = fp.Legs.Item(j)
          ' Uses nAdjust from the previous leg's destination, e.g. DepTime 30 with nAdjust -60 and
          ' Repeat 1440 gives 1410; adding Repeat keeps the result non-negative while the shift is
          ' no larger than one period.
          leg.DepTime = CInt((leg.DepTime + nAdjust + fp.Repeat) Mod fp.Repeat)
          If leg.Dest_HasUTCOffset Then
            If nMin_Adjust < 0 Then
              nAdjust = leg.Dest_UTCOffset_Std - leg.Dest_UTCOffset_Sum
            Else
              nAdjust = leg.Dest_UTCOffset_Sum - leg.Dest_UTCOffset_Std
            End If
          Else
            nAdjust = nMin_Adjust
          End If
          leg.ArrTime = CInt((leg.ArrTime + nAdjust + fp.Repeat) Mod fp.Repeat)
          ' The file's arrival is DepTime + Duration, so Duration follows the moved times.
          leg.Duration = (leg.ArrTime + fp.Repeat - leg.DepTime) Mod fp.Repeat
          fp.Legs.Item(j) = leg
        Next j
      End If
      ' Written back for every index, including plans that were not adjusted.
      listFP_Main.Item(i) = fp
      IncProgressBar_1(1)
      If bAbort Then Exit For
    Next i
    CloseProgressBar_1()
    FPEditor.FPListChanged(1, True, -2)
  End Sub


End Module
