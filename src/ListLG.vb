Imports AIFP2.ListFP
Imports System.Collections.Generic
Imports System.Collections
Imports System.Windows.Forms

Module ListLG
    'Determines whether there are any days set in the bDOW array
    Friend Function AnyDay(ByVal bDOW() As Boolean) As Boolean
        Dim i As Integer

        AnyDay = False
        ' Checks every element without stopping early. An array with no elements gives False.
        For i = 0 To UBound(bDOW)
            AnyDay = AnyDay Or bDOW(i)
        Next
    End Function

    'Created 2.1.6.2  47187
    'Makes a new listLG from the legs in fpitem
    Friend Sub MakeLegList(ByRef listLG As List(Of LGListItem), ByRef fp As FPListItem, ByVal nCruise As Integer)
        Dim prev_leg As FPListItem.Leg, leg As FPListItem.Leg, legIndex As Integer, legCount As Integer
        Dim sOrigICAO As String
        Dim bOrigHasUtcOffset As Boolean, nOrigUTCOffset_Std As Integer, nOrigUTCOffset_Sum As Integer
        Dim lgItem As LGListItem, ddeResult As DDE
    
        legCount = fp.Legs.Count
        ' The legs form a circular trip, so leg 0 departs from the last leg's destination. fp.Legs
        ' must hold at least one leg, or index -1 throws.
        prev_leg = fp.Legs(legCount - 1)    'last leg....The origin of the first leg in the fp...circular triplist

        sOrigICAO = prev_leg.Dest_ICAO  'The origin of leg 0 is the dest of the last leg
        bOrigHasUtcOffset = prev_leg.Dest_HasUTCOffset
        nOrigUTCOffset_Std = prev_leg.Dest_UTCOffset_Std
        nOrigUTCOffset_Sum = prev_leg.Dest_UTCOffset_Sum


        ' Existing items are discarded first.
        listLG.Clear()
        For legIndex = 0 To legCount - 1
            leg = fp.Legs(legIndex)

            lgItem = New LGListItem

            ' FileRef is the 1-based position of the leg in fp.Legs.
            lgItem.FileRef = legIndex + 1
            lgItem.DepTime = leg.DepTime
            LegDOWFromTimeValue(leg.DepTime, fp.Repeat, lgItem.DOW)

            lgItem.Dest_ICAO = leg.Dest_ICAO
            lgItem.Dest_IATA = GetAirportIATA_ICAO(leg.Dest_ICAO)
            ddeResult = CalcDDE(sOrigICAO, leg.Dest_ICAO, nCruise, leg.DepTime)
            ' A stored Duration more than 2 minutes away from the computed DDE duration counts as
            ' a user-entered time.
            lgItem.IsUserETA = (Math.Abs(ddeResult.Duration - leg.Duration) > 2)
            lgItem.TNG = leg.TNG
            lgItem.ArrTime = leg.ArrTime
            lgItem.Duration = leg.Duration
            lgItem.Alt = leg.Alt
            lgItem.UseFN = leg.UseFN
            lgItem.FN = leg.FN
            lgItem.Orig_ICAO = sOrigICAO
            lgItem.Orig_HasUTCOffset = bOrigHasUtcOffset
            lgItem.Orig_UTCOffset_Std = nOrigUTCOffset_Std
            lgItem.Orig_UTCOffset_Sum = nOrigUTCOffset_Sum

            lgItem.Dest_HasUTCOffset = leg.Dest_HasUTCOffset
            lgItem.Dest_UTCOffset_Std = leg.Dest_UTCOffset_Std
            lgItem.Dest_UTCOffset_Sum = leg.Dest_UTCOffset_Sum

            ' Days of week only matter for repeats of one day (1440) or longer.
            lgItem.CheckDOW = (fp.Repeat >= 1440)

            ' Index -1 appends lgItem itself. With bUpdateList False, the editor is not refreshed
            ' for each leg.
            PutLGItemInList(listLG, lgItem, -1, False, False, fp.Repeat)

            'The dest for leg becomes the origin of the next leg
            sOrigICAO = leg.Dest_ICAO
            ' Carry the dest offsets forward so the next leg's origin data matches this leg's
            ' dest.
            bOrigHasUtcOffset = lgItem.Dest_HasUTCOffset
            nOrigUTCOffset_Std = lgItem.Dest_UTCOffset_Std
            nOrigUTCOffset_Sum = lgItem.Dest_UTCOffset_Sum

        Next

    End Sub

    ' nIndex:
    '    -1 -- Add new item
    '     0 thru n -- Replace item at index nIndex
    'bSelect:  True if the added item should be selected
    'return: index of added/modified item
    'In most cases leg is a new LGListItem. If leg.Orig_ICAO is ""  then the existing orig is kept.
    'If leg.Dest_ICAO is "" then existing dest is kept.
    'Note that leg.UseFN is special.
    '      -1 means "keep existing UseFN state"  (This is a change from previous usage.)
    '                                  Seems this state doesn't exist anymore. (2.1.6.0 Apr 10, 2022)
    '      0  means get FN from DB
    '      1  means get FN from leg.FN
    'nRepeat:  This is forpfp.Repeat  --  0 if this block is to be treated as a fp block.
    Friend Function PutLGItemInList(ByRef listLG As List(Of LGListItem), ByRef leg_ As LGListItem, _
                                    ByVal iIndex As Integer, ByVal bSelect As Boolean, ByVal bUpdateList As Boolean, _
                                    ByVal nRepeat As Integer) As Integer

        Dim leg As LGListItem
        Dim iDay As Integer, nShortRepeat As Integer

        ' Any index outside the list, including -1, appends leg_ itself rather than a copy, and
        ' its index becomes the last one.
        If iIndex >= 0 And iIndex < listLG.Count Then

            'Change the current leg from the listLG item: listLG(iIndex)

            leg = listLG(iIndex)

            If leg_.Orig_ICAO <> "" Then
                'Modify this leg with sub values from leg_ that are non-blank
                leg.Orig_ICAO = leg_.Orig_ICAO
                leg.Orig_HasUTCOffset = leg_.Orig_HasUTCOffset
                leg.Orig_UTCOffset_Std = leg_.Orig_UTCOffset_Std
                leg.Orig_UTCOffset_Sum = leg_.Orig_UTCOffset_Sum
            End If

            If leg_.Dest_ICAO <> "" Then
                leg.Dest_ICAO = leg_.Dest_ICAO
                leg.Dest_IATA = leg_.Dest_IATA
                leg.Dest_HasUTCOffset = leg_.Dest_HasUTCOffset
                leg.Dest_UTCOffset_Std = leg_.Dest_UTCOffset_Std
                leg.Dest_UTCOffset_Sum = leg_.Dest_UTCOffset_Sum
                leg.IsUserETA = leg_.IsUserETA
            End If

            ' The "not given" values are -2500 for times, -1 for FN, -1000 for Alt and a negative
            ' UseFN. These are the values New sets, so fields left at their defaults keep the
            ' existing value.
            If leg_.DepTime <> -2500 Then               'DepTime is specified in leg_
                leg.DepTime = leg_.DepTime
            End If

            If leg_.ArrTime <> -2500 Then               'ArrTime is specified in leg_
                leg.ArrTime = leg_.ArrTime      'possibly unnormalized
                If nRepeat > 0 And nRepeat <= 1440 Then
                    nShortRepeat = nRepeat
                Else
                    nShortRepeat = 1440
                End If
                ' Duration wraps over the repeat, capped at one day. Dep 1380, arr 60, repeat 1440
                ' gives (60 - 1380 + 1440) Mod 1440 = 120.
                If leg_.DepTime <> -2500 Then
                    'we need to calculate leg.Duration
                    leg.Duration = (leg_.ArrTime - leg_.DepTime + nShortRepeat) Mod nShortRepeat
                End If

            ElseIf leg_.DepTime <> -2500 Then
                'DepTime is specified, and ArrTime is not
                'Either leg_.Duration is good, or we just use leg.Duration
                leg.ArrTime = (leg_.DepTime + leg.Duration) Mod If(nRepeat > 0, nRepeat, 1440)
            End If

            If leg_.FN <> -1 Then
                leg.FN = leg_.FN
            End If
            If leg_.Alt <> -1000 Then
                leg.Alt = leg_.Alt
            End If
            If leg_.UseFN >= 0 Then
                leg.UseFN = leg_.UseFN
            End If
            ' TNG has no "not given" value and is always copied, so a False in leg_ clears it.
            leg.TNG = leg_.TNG

            ' An all-false DOW in leg_ keeps the existing days. Otherwise all seven days are
            ' replaced.
            If AnyDay(leg_.DOW) = True Then
                For iDay = 0 To UBound(leg.DOW)
                    leg.DOW(iDay) = leg_.DOW(iDay)
                Next
            End If
        Else
            listLG.Add(leg_)
            iIndex = listLG.Count - 1
        End If

        'Remember the  currentLG
        currentLG = leg_

        If bUpdateList Then
            ' Selects the item at iIndex only when bSelect is True, and passes -1 otherwise.
            FPEditor.LGListChanged(1, bUpdateList, CInt(IIf(bSelect, iIndex, -1)))
        End If

        Return iIndex
    End Function


    Friend Function GetLGListIndex_Item(ByRef listLG As List(Of LGListItem), ByRef leg As LGListItem) As Integer
        'This is not a good way to define a specific LGListItem for comparison

        'Returns the index of the leg that matches leg.   If leg.Orig_ICAO = "", then no ORIG_ICAO must match.
        'Others cases are similar, However if leg.Dest_ICAO = "" then there is a match no matter what the lgitem.dest_icao is.
        Dim leg_ As LGListItem
        Dim iIndex As Integer

        If Not leg Is Nothing Then
            ' Searches from the end, so the last matching item in the list wins.
            For iIndex = listLG.Count - 1 To 0 Step -1
                leg_ = listLG.Item(iIndex)

                Dim iDay As Integer
                ' All seven days must agree. iDay ends at 7 only when no day differed.
                For iDay = 0 To 6
                    If leg_.DOW(iDay) Xor leg.DOW(iDay) Then
                        Exit For
                    End If
                Next
                If iDay > 6 Then
                    ' Orig_ICAO and Dest_ICAO must be equal, so an empty value only matches an
                    ' empty value.
                    If leg_.Orig_ICAO = leg.Orig_ICAO Then
                        If leg_.Dest_ICAO = leg.Dest_ICAO Then
                            ' Times are compared as time of day (Mod 1440), so the day is checked
                            ' only through DOW.
                            If (leg_.DepTime Mod 1440) = (leg.DepTime Mod 1440) Then
                                If (leg_.ArrTime Mod 1440) = (leg.ArrTime Mod 1440) Then
                                    If leg_.FN = leg.FN AndAlso _
                                            leg_.TNG = leg.TNG AndAlso _
                                            leg_.Alt = leg.Alt Then

                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If


            Next
            ' When nothing matches, the For loop runs past 0 and leaves iIndex at -1, so -1 is
            ' returned. On a match, Exit For leaves iIndex at that item.
            Return iIndex
        Else
            Return -1
        End If
    End Function

    'Get the dest of the leg in listlG
    Friend Function GetLGDestDes_Index(ByRef listLG As List(Of LGListItem), ByVal iIndex As Integer) As String
        Dim leg As LGListItem

        ' An out-of-range index gives "".
        If (iIndex >= 0 And iIndex < listLG.Count) Then
            leg = listLG(iIndex)
            If bUseIATA Then
                Return leg.Dest_IATA
            Else
                Return leg.Dest_ICAO
            End If
        End If
        Return ""
    End Function
    'Deletes the listLG item at iIndex
    'bSelects  -- not used (argument needs to be explicit not optional)
    'return the index of the item, or -1 if none.
    Friend Function DeleteLGListItem_Index(ByRef listLG As List(Of LGListItem), ByVal iIndex As Integer, ByVal bSelect As Boolean) As Integer

        ' bSelect is not used. The editor is notified only when an item is removed, and -1 is
        ' returned otherwise.
        If iIndex >= 0 AndAlso iIndex < listLG.Count Then
            listLG.RemoveAt(iIndex)
            FPEditor.LGListChanged(-1, True, -2)
        Else
            iIndex = -1
        End If
        Return iIndex
    End Function

    'Create a legitem that has almost everything copied from leg copies DepTime and ArrTime if nForDay is 0 thru 6
    Friend Function MakeCopyOfLGListItem(ByRef leg As LGListItem, ByVal nForDay As Integer) As LGListItem
        Dim legNew As New LGListItem, i As Integer

        legNew = New LGListItem

        ' Index_DOW, DepTime_Dpy, CheckDOW and Consolidated are not copied and keep the defaults
        ' from New.
        legNew.Orig_ICAO = leg.Orig_ICAO
        legNew.Orig_HasUTCOffset = leg.Orig_HasUTCOffset
        legNew.Orig_UTCOffset_Std = leg.Orig_UTCOffset_Std
        legNew.Orig_UTCOffset_Sum = leg.Orig_UTCOffset_Sum

        legNew.Dest_ICAO = leg.Dest_ICAO
        legNew.Dest_IATA = leg.Dest_IATA
        legNew.Dest_HasUTCOffset = leg.Dest_HasUTCOffset
        legNew.Dest_UTCOffset_Std = leg.Dest_UTCOffset_Std
        legNew.Dest_UTCOffset_Sum = leg.Dest_UTCOffset_Sum

        legNew.FN = leg.FN
        legNew.TNG = leg.TNG
        legNew.Alt = leg.Alt
        legNew.UseFN = leg.UseFN
        legNew.IsUserETA = leg.IsUserETA
        legNew.Duration = leg.Duration
        legNew.FileRef = leg.FileRef

        ' Places the copy on day nForDay at the same time of day. DepTime 2950 for nForDay 4 gives
        ' 2950 Mod 1440 + 5760 = 5830. Unset times stay -2500, and only that day is set in DOW.
        If nForDay >= 0 And nForDay <= 6 Then
            'Force the DepTime and ArrTime to be is repeats for nForDay
            If leg.DepTime <> -2500 Then
                legNew.DepTime = leg.DepTime Mod 1440 + nForDay * 1440
            End If
            If leg.ArrTime <> -2500 Then
                legNew.ArrTime = leg.ArrTime Mod 1440 + nForDay * 1440
            End If
            legNew.DOW(nForDay) = True
        Else
            'Leave the DepTime, ArrTime etc as it was and copy the repeats
            legNew.DepTime = leg.DepTime        'possibly unnormalized
            legNew.ArrTime = leg.ArrTime        'possibly unnormalized
            'legnew.Duration  has already been filled in

            For i = 0 To 6
                If leg.DOW(i) Then
                    legNew.DOW(i) = True
                End If
            Next
        End If
        Return legNew
    End Function

    'Return True if any legs without a UTC offset for the orig or the dest are found.
    Friend Function UnknownLocalTimeInLGList(ByRef listLG As List(Of LGListItem)) As Boolean
        Dim leg As LGListItem, i As Integer

        UnknownLocalTimeInLGList = False
        For i = 0 To listLG.Count - 1
            leg = listLG(i)
            ' Stops at the first leg missing either offset. An empty list gives False.
            If Not leg.Orig_HasUTCOffset OrElse Not leg.Dest_HasUTCOffset Then
                UnknownLocalTimeInLGList = True
                Exit For
            End If
        Next
    End Function

    'Given iIndex, which is the index of a dis play contrl list item return the index in the main list.
    Friend Function GetLGListIndex_DpyCtrl(ByVal iIndex As Integer) As Integer
        Dim leg As LGListItem, iDay As Integer

        If iIndex >= 0 And iIndex < listLG_DpyCtrl.Count Then
            leg = listLG_DpyCtrl(iIndex)
            For iDay = 0 To 6
                ' The first day slot holding an index gives the main-list index. Returns -1 if no
                ' slot is set or iIndex is out of range.
                If leg.Index_DOW(iDay) >= 0 Then
                    Exit For
                End If
            Next
            If iDay <= 6 Then
                If leg.Index_DOW(iDay) < listLG_Main.Count Then
                    Return leg.Index_DOW(iDay)
                End If
            End If

        End If
        Return -1
    End Function
    Friend Function GetLGListItem_DpyCtrl(ByVal iIndex As Integer) As LGListItem
        Dim iMain As Integer

        iMain = GetLGListIndex_DpyCtrl(iIndex)
        ' When nothing is found, returns a blank item holding the "not given" values rather than
        ' Nothing.
        If iMain >= 0 Then
            Return listLG_Main(iMain)
        Else
            Return New LGListItem
        End If
    End Function
    'Build up the legList for display in the listDisplay.
    Friend Sub MakeLGDisplayCtrlList(ByRef listLG As List(Of LGListItem), ByRef listLG_DpyCtrl As List(Of LGListItem), ByVal bConsolidate As Boolean)
        Dim leg As New LGListItem, iLG_Main As Integer, iLG_Cnsld As Integer, iDay As Integer, leg_Cnsld As LGListItem
        Dim nDays As Integer

        listLG_DpyCtrl.Clear()
        For iLG_Main = 0 To listLG.Count - 1
            ' Work on a clone so that reducing DepTime to time of day below leaves listLG's
            ' DepTime unchanged.
            leg = CType(listLG(iLG_Main).Clone(), LGListItem)

            For iDay = 0 To 6
                ' Because Clone shares Index_DOW with listLG(iLG_Main), these writes also reach
                ' the main list item.
                leg.Index_DOW(iDay) = -1    'put a known value in.
            Next
            If leg.DepTime <> -2500 Then
                ' Stores this main-list index in the slot for the departure's day. DepTime \ 1440
                ' must be 0 to 6, so DepTime must be below 10080; for example, 2950 \ 1440 = 2.
                leg.Index_DOW(leg.DepTime \ 1440) = iLG_Main
                ' With no local time and no offset, the shown time equals DepTime. Local time uses
                ' the origin's offsets; otherwise the fixed nTimeZoneOffset is added.
                If Not bUseLocalTime And nTimeZoneOffset = 0 Then
                    leg.DepTime_Dpy = leg.DepTime
                ElseIf bUseLocalTime Then
                    leg.DepTime_Dpy = NormalizeTime(AdjustForTimeZone_Time(leg.DepTime, False, leg.Orig_UTCOffset_Std, leg.Orig_UTCOffset_Sum), nNormalizeLGListDepTimes)
                Else
                    leg.DepTime_Dpy = NormalizeTime(leg.DepTime + nTimeZoneOffset, nNormalizeLGListDepTimes)
                End If
            End If
            leg.Consolidated = False

            listLG_DpyCtrl.Add(leg)
        Next

        'Consolidate the days if possible
        'This step could be merged with other operations in the Make_LGList call
        'But I want to check here to make sure the consoldiation is ok.
        If bConsolidate Then
            For iLG_Main = 0 To listLG_DpyCtrl.Count - 1
                leg = listLG_DpyCtrl(iLG_Main)
                If Not leg.Consolidated Then        'don't use this leg if previously consolidated
                    ' From here the leg holds time of day only, so it can be compared with legs on
                    ' other days.
                    leg.DepTime = leg.DepTime Mod 1440
                    leg.DepTime_Dpy = leg.DepTime_Dpy Mod 1440
                    For iLG_Cnsld = iLG_Main + 1 To listLG_DpyCtrl.Count - 1
                        leg_Cnsld = listLG_DpyCtrl(iLG_Cnsld)
                        If Not leg_Cnsld.Consolidated Then
                            If leg_Cnsld.Dest_ICAO.Equals(leg.Dest_ICAO, StringComparison.OrdinalIgnoreCase) Then
                                If leg_Cnsld.FN = leg.FN Then
                                    If leg_Cnsld.UseFN = leg.UseFN Then
                                        ' Legs whose departure times of day differ by at most 2
                                        ' minutes count as the same flight. Arrival times are not
                                        ' compared.
                                        If leg_Cnsld.Alt = leg.Alt Then
                                            'The arrival times of the 2 legs do not have to agree -- change 1 Jan 2001
                                            If Math.Abs((leg_Cnsld.DepTime Mod 1440) - leg.DepTime) <= 2 Then
                                                'The deptime is in agreement. Now must check if the days of operation are compatible
                                                nDays = 0
                                                ' nDays counts the days this leg already holds
                                                ' before the first free day the other leg flies.
                                                ' That one day is taken and the other leg is marked
                                                ' for removal, so only one day is merged per
                                                ' candidate.
                                                For iDay = 0 To 6
                                                    If leg.Index_DOW(iDay) >= 0 Then
                                                        nDays += 1
                                                    Else
                                                        If leg_Cnsld.DOW(iDay) Then
                                                            If leg.Index_DOW(iDay) >= 0 Then
                                                                Exit For
                                                            Else
                                                                leg.Index_DOW(iDay) = iLG_Cnsld
                                                                listLG_DpyCtrl(iLG_Cnsld).Consolidated = True
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                Next

                                                ' Running average of the departure time, truncated.
                                                ' A leg at 600 holding 1 day merged with one at 603
                                                ' gives (600*1 + 603) \ 2 = 601.
                                                leg.DepTime = (leg.DepTime * nDays + leg_Cnsld.DepTime Mod 1440) \ (nDays + 1)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    listLG_DpyCtrl(iLG_Main) = leg
                End If
            Next

            'Now remove the legs that have been consolidated into other legs.
            For iLG_Main = listLG_DpyCtrl.Count - 1 To 0 Step -1
                If listLG_DpyCtrl(iLG_Main).Consolidated Then
                    listLG_DpyCtrl.RemoveAt(iLG_Main)
                End If
            Next
        End If

        'Resort the list in order of increasing DepTime   BUT DepTime_Dpy ??
        listLG_DpyCtrl.Sort(New LGListItem.Compare_DepTime)


        'if the dests are to be in local times, then this will change the notion of max.
        'So swap elts to make sure that [0] has the min DepTime_Dpy
        If bUseLocalTime Or nTimeZoneOffset <> 0 Then
            ' Rotates so the smallest DepTime_Dpy comes first while keeping the cyclic order. With
            ' 5 items and the minimum at 2, the order becomes 2, 3, 4, 0, 1.
            iLG_Cnsld = 0
            For iLG_Main = 1 To listLG_DpyCtrl.Count - 1
                If listLG_DpyCtrl(iLG_Main).DepTime_Dpy < listLG_DpyCtrl(iLG_Cnsld).DepTime_Dpy Then iLG_Cnsld = iLG_Main
            Next
            'iLF_Cnsld is the index of the first leg. Move all legs before this leg to the end.
            If iLG_Cnsld > 0 Then
                For iLG_Main = 0 To iLG_Cnsld - 1
                    listLG_DpyCtrl.Add(listLG_DpyCtrl(iLG_Main))
                Next
                ' Items are appended before removal, so indexes 0 to iLG_Cnsld-1 stay valid while
                ' copying.
                listLG_DpyCtrl.RemoveRange(0, iLG_Cnsld)
            End If
        End If

        ' With an empty list, sStartsAtAirport_ICAO keeps its previous value.
        If listLG_DpyCtrl.Count > 0 Then sStartsAtAirport_ICAO = listLG_DpyCtrl(0).Orig_ICAO

    End Sub


#Region "LGListItem"
    'orig_abc etc refer to the departing airport. dest_abc  etc refer to the arriving airport info
    Friend Class LGListItem
        Implements ICloneable

        Public Orig_ICAO As String, Orig_HasUTCOffset As Boolean
        Public Orig_UTCOffset_Std As Integer, Orig_UTCOffset_Sum As Integer
        Public DepTime As Integer, DepTime_Dpy As Integer
        Public Dest_ICAO As String, Dest_IATA As String
        Public Dest_HasUTCOffset As Boolean     'true if the are able to get a UTCOffset for the dest
        Public Dest_UTCOffset_Std As Integer    'if Dest_HasUTCOffset is false the UTCOffset is not real.
        Public Dest_UTCOffset_Sum As Integer
        Public ArrTime As Integer
        Public FN As Integer
        Public TNG As Boolean
        Public Alt As Integer
        Public UseFN As Integer     'true if FN is to be used rather than ROUTE for finding data
        Public IsUserETA As Boolean     'true if this is an User entered time or (arrival time - deptime) which differs from the best DDE time
        ''' <summary>
        ''' DOW(6) holds seven days, 0 to 6.
        ''' </summary>
        Public DOW(6) As Boolean    'true if repeating day of week.
        Public Index_DOW(6) As Integer
        Public Duration As Integer
        Public FileRef As Integer      '2.1.6.0  APr 7, 2022
        Public CheckDOW As Boolean      'Used in LGEDitor Sep 12, 2022
        Public Consolidated As Boolean

        Public Sub New()
            Orig_ICAO = ""
            Orig_HasUTCOffset = False
            Orig_UTCOffset_Std = 0
            Orig_UTCOffset_Sum = 0
            ' -2500 marks a time that has not been set. PutLGItemInList keeps the existing time
            ' when it sees this value.
            DepTime = -2500
            DepTime_Dpy = -2500
            Dest_ICAO = ""
            Dest_IATA = ""
            ArrTime = -2500
            FN = -1
            TNG = False
            Alt = -1000
            UseFN = -1
            IsUserETA = False
            Dest_HasUTCOffset = False   'Set centrally done in LGEDitor as leg data is changed
            Dest_UTCOffset_Std = 0
            Dest_UTCOffset_Sum = 0
            For i As Integer = 0 To UBound(DOW)
                DOW(i) = False
                Index_DOW(i) = -1
            Next
            Duration = 0
            FileRef = 0
            CheckDOW = False
        End Sub

        ''' <summary>
        ''' MemberwiseClone is shallow. The clone shares the DOW and Index_DOW arrays with the
        ''' original, so writing to either array through the clone also changes the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

        Public Overrides Function ToString() As String
            Dim bConsolidate As Boolean, nRepeat As Integer
            Dim sDest As String, sX As String, sAlt As String, sFType As String

            If Dest_ICAO <> "" Then
                'MUST BE MORE CAREFUL WITH TNG and ALT: not sure what works here. 25.3.12
                If bUseIATA Then
                    sDest = Dest_IATA
                    If sDest = "" Then
                        ' The * marks an airport with no IATA code, which is then shown by its
                        ' ICAO code.
                        sDest = "*" & Dest_ICAO         'use * for problem airport
                    End If
                Else
                    sDest = Dest_ICAO
                End If
                If TNG Then
                    sX = "x"
                Else
                    sX = ""
                End If
                ' Pads so altitudes line up: 5 gets four spaces, 50 gets two, and 99 and above get
                ' none.
                If Alt <= 9 Then
                    sAlt = "    "
                ElseIf Alt < 99 Then
                    sAlt = "  "
                Else
                    sAlt = ""
                End If
                sAlt &= Alt.ToString()

                sFType = ""
                If UseFN > 0 Then
                    sFType = "F"
                ElseIf UseFN = 0 Then
                    sFType = "R"
                End If
                ' bConsolidate is True only when the weekly option is on and chkConsolidate is
                ' off. It affects only the departure column.
                If FPEditor.frmFPEditor.rbWeek.Checked And Not FPEditor.frmFPEditor.chkConsolidate.Checked Then bConsolidate = True
                nRepeat = FPEditor.GetRepeatFromChk()
                ' A repeat of 0 or less is shown as a daily repeat.
                If nRepeat <= 0 Then nRepeat = 1440
                sDest &= vbTab & FormatTime(DepTime, Duration, Dest_UTCOffset_Std, Dest_UTCOffset_Sum, nRepeat, False, Orig_UTCOffset_Std, Orig_UTCOffset_Sum) & vbTab & FN & vbTab & sX & vbTab & sAlt & vbTab & sFType & FormatDOW(DepTime, Orig_UTCOffset_Std, Orig_UTCOffset_Sum, DOW, nRepeat)
                ToString = FormatTime(DepTime, 0, Orig_UTCOffset_Std, Orig_UTCOffset_Sum, nRepeat, bConsolidate, 0, 0) & _
                    vbTab & sDest      'listLG(n)
            Else
                ' Items with no destination show as a blank row.
                ToString = "   "
            End If
        End Function

        Public Class Compare_DepTime
            Implements IComparer(Of LGListItem)

            Public Function Compare(ByVal x As LGListItem, _
                                     ByVal y As LGListItem) As Integer Implements IComparer(Of LGListItem).Compare

                ' Compares raw DepTime, so the day counts first and unset times (-2500) sort
                ' before all others.
                Return x.DepTime.CompareTo(y.DepTime)

            End Function
        End Class
    End Class
#End Region 'LGListItem

End Module
