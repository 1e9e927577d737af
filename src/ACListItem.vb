' Maintains the aircraft list: ACListItem entries holding a reference number, title, cruise speed
' and folder path, which flight plans in listFP_Main point to through ACRefNo. MakeACListItem is
' the single validated path for adding or replacing an entry, rejecting clashing reference numbers
' and, depending on nMode, clashing titles. The delete and renumber routines keep the flight plans
' and the list consistent. The renumber routines rewrite both lists from one old-to-new mapping.
' The shared counter nHighestACRefNo supplies the next free reference number and the padding width
' for display strings. Every change is reported through FPEditor.ACListChanged.
Option Explicit On
Option Strict On


Module listAC
    ''' <summary>
    ''' Resets nHighestACRefNo along with the list, so GetNextACRefNo starts again at 1.
    ''' </summary>
    Friend Sub ClearACList(ByRef listAC As List(Of ACListItem))

        listAC.Clear()
        nHighestACRefNo = 0
        FPEditor.ACListChanged(-2, True, -1)
    End Sub


    ''' <summary>
    ''' Linear scan that returns the first index whose RefNo matches, or -1 when there is none.
    ''' </summary>
    Friend Function GetACListIndex_RefNo(ByRef listAC As List(Of ACListItem), ByVal nRefNo As Integer) As Integer

        For i = 0 To listAC.Count - 1
            If listAC.Item(i).RefNo = nRefNo Then Return i
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Title comparison is ordinal and case-insensitive, so "abc" and "ABC" count as the same
    ''' aircraft. This matches the duplicate-title test in MakeACListItem.
    ''' </summary>
    Friend Function GetACListIndex_Title(ByRef listAC As List(Of ACListItem), ByVal sTitle As String) As Integer

        For i = 0 To listAC.Count - 1
            If listAC.Item(i).Title.Equals(sTitle, System.StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function


    ''' <summary>
    ''' On a hit, returns the stored object itself, so edits to it change the list entry. On a miss,
    ''' returns a new default item with RefNo 0 and an empty Title.
    ''' </summary>
    Friend Function GetACListItem_RefNo(ByRef listAC As List(Of ACListItem), ByVal nRefNo As Integer) As ACListItem
        Dim nIndex As Integer = GetACListIndex_RefNo(listAC, nRefNo)
        If nIndex <> -1 Then
            Return listAC.Item(nIndex)
        Else
            Return New ACListItem
        End If
    End Function


    Friend Function GetACListItem_Title(ByRef listAC As List(Of ACListItem), ByVal sTitle As String) As ACListItem
        Dim nIndex As Integer = GetACListIndex_Title(listAC, sTitle)
        If nIndex <> -1 Then
            Return listAC.Item(nIndex)
        Else
            Return New ACListItem
        End If
    End Function


    ''' <summary>
    ''' An out-of-range index is ignored silently, and then no change notification is raised.
    ''' </summary>
    Friend Sub DeleteACListItem_Index(ByRef listAC As List(Of ACListItem), ByVal iIndex As Integer, ByVal bUpdateList As Boolean)

        If iIndex >= 0 And iIndex < listAC.Count Then
            listAC.RemoveAt(iIndex)
            FPEditor.ACListChanged(1, bUpdateList, -1)
        End If

    End Sub

    ''' <summary>
    ''' Only the first entry with the given RefNo is removed.
    ''' </summary>
    Friend Sub DeleteACListItem_RefNo(ByRef listAC As List(Of ACListItem), ByVal nRefNo As Integer, ByVal bUpdateList As Boolean)

        For i = 0 To listAC.Count - 1
            If listAC.Item(i).RefNo = nRefNo Then
                DeleteACListItem_Index(listAC, i, bUpdateList)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Keeps or removes entries by membership of their RefNo in listAC_RefNo. BinarySearch is only
    ''' correct if that list is sorted ascending without duplicates.
    ''' </summary>
    Friend Sub DeleteACListItem_List(ByRef listAC As List(Of ACListItem), ByRef listAC_RefNo As List(Of Integer), ByVal bInList As Boolean)

        Dim bFound As Boolean = False
        Dim iTmp As Integer
        ' Walks backwards so RemoveAt never shifts an entry that has not yet been visited.
        For i = listAC.Count - 1 To 0 Step -1
            iTmp = listAC_RefNo.BinarySearch(listAC.Item(i).RefNo)
            'listAC_RefNo search requirements:
            ' list must be sorted by ascending Refno (no duplicate items allowed)
            ' method returns zero or greater if Refno found
            If bInList Xor iTmp < 0 Then
                ' With bInList True, an entry is removed when its RefNo is found (iTmp >= 0). With
                ' bInList False, it is removed when its RefNo is absent. For example, with refs
                ' {3, 8} and bInList False, AC#5 is removed and AC#8 is kept.
                listAC.RemoveAt(i)
                bFound = True
            End If
        Next
        ' Raises one notification for the whole batch, and only if something was removed.
        If bFound Then FPEditor.ACListChanged(1, True, -1)

    End Sub

    ''' <summary>
    ''' Returns False when the user cancels. In that case nothing is touched.
    ''' </summary>
    Friend Function DeleteAC_Unused(ByVal listAC As List(Of ACListItem)) As Boolean

        Dim bOK As Boolean
        Dim listAC_RefNo As New List(Of Integer)
        Dim sMsg As String = ""

        If MsgBox("Please confirm all unused aircraft are to be deleted from the Aircraft List", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            For Each FP As ListFP.FPListItem In listFP_Main
                ListUsedACandAP(FP, listAC_RefNo, Nothing, False)
            Next
            ' listAC_RefNo now holds the RefNos used by flight plans, so passing False removes
            ' every aircraft that no flight plan uses.
            DeleteACListItem_List(listAC, listAC_RefNo, False)
            bOK = True
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' nHighestACRefNo is raised only by MakeACListItem and reset only by ClearACList, so deleting
    ''' the top entry does not free its number.
    ''' </summary>
    Public Function GetNextACRefNo() As Integer
        Return nHighestACRefNo + 1
    End Function


    ''' <summary>
    ''' nMode &lt; 0 adds an entry and nMode &gt;= 0 replaces the entry at that index. Returns the
    ''' affected index, or -1 when a clash was found. sMsg receives the reason or a warning.
    ''' </summary>
    Friend Function MakeACListItem(ByRef listAC As List(Of ACListItem), ByVal nRefNo As Integer, ByVal nCruise As Integer, ByVal sTitle As String, ByVal sPath As String _
                                   , ByVal nMode As Integer, ByRef sMsg As String, ByVal bRestoreCruiseSpeed As Boolean, ByVal bUpdateList As Boolean) As Integer
        Dim lac As New ACListItem
        Dim lac_In As New ACListItem
        Dim bTitleMatch As Boolean
        Dim bCruiseChanged As Boolean = (lac.Cruise <> nCruise)
        Dim bUpdateOK As Boolean
        Dim nIndex As Integer
        Dim sMsg_Tmp As String = ""

        lac_In.RefNo = nRefNo
        sTitle = sTitle.Trim
        lac_In.Title = sTitle
        lac_In.Cruise = nCruise
        lac_In.Path = sPath

        If ValidateAC(lac_In, sMsg_Tmp) Then
            'Test if RefNo is already in list and/or if the title already is in list
            For nIndex = listAC.Count - 1 To 0 Step -1
                lac = listAC.Item(nIndex)
                bTitleMatch = sTitle.Equals(lac.Title, System.StringComparison.OrdinalIgnoreCase)
                ' AndAlso binds tighter than OrElse. A same-title entry is therefore tolerated
                ' when restoring cruise speeds, and so is the very slot being updated.
                bUpdateOK = bTitleMatch AndAlso bRestoreCruiseSpeed OrElse nMode >= 0 AndAlso nIndex = nMode
                'bUpdateOK = Title in list and either bRestoreCruiseSpeed or its position in list is nMode
                If nRefNo = lac.RefNo AndAlso Not bUpdateOK Then
                    'nIndex = -1 if RefNo not found in list
                    If nMode >= 0 Or Not bTitleMatch Or Not nCruise = lac.Cruise Then
                        'Always fail if duplicate RefNo
                        'Fail if ACToolUpdateAC or AttachAircraft and duplicate Title or Cruise
                        sMsg_Tmp = "AC#" & nRefNo.ToString & " already exists in the Aircraft List"
                    End If
                    ' Leaving early keeps nIndex >= 0, which the test below turns into a failure.
                    ' An add whose RefNo, title and cruise all equal an existing entry fails
                    ' without a message.
                    Exit For
                ElseIf bTitleMatch AndAlso Not bUpdateOK Then
                    sMsg_Tmp = "An aircraft with the title """ & sTitle & """ is already in the Aircraft List"
                    ' Only nMode -2 makes a duplicate title fatal. With nMode -1, the loop
                    ' continues and the item is still added, with the warning left in sMsg.
                    If nMode = -2 Then
                        nIndex = -2
                        Exit For
                    End If
                End If
            Next
            ' Completing a Step -1 loop leaves nIndex at -1, so -1 here means no early exit
            ' occurred.
            If nIndex = -1 Then
                'RefNo and title are acceptable
                If nMode < 0 Then
                    'Add mode
                    listAC.Add(lac_In)
                    nIndex = listAC.Count - 1
                Else
                    'Update mode
                    listAC.Item(nMode) = lac_In
                    ' The slot now holds lac_In itself, so Valid and Radius_Parking of the
                    ' replaced entry return to their defaults.
                    nIndex = nMode
                    'do not need to update FP list because renumber is not allowed using this function
                End If

                'nIndex = index of aircraft that is updated or added

                If lac_In.RefNo > nHighestACRefNo Then nHighestACRefNo = lac_In.RefNo

                FPEditor.ACListChanged(1, bUpdateList, nIndex)

                If bCruiseChanged And Not currentFP Is Nothing Then
                    ' Only the open flight plan using this aircraft needs its leg distances and
                    ' ETAs recomputed.
                    If currentFP.ACRefNo = nRefNo Then FPEditor.GetLegDistanceAndETA(True)
                End If
                bACListChanged = True
            Else
                ' Turns an early-exit index (a RefNo clash, or -2 from a title clash) into the
                ' failure result.
                nIndex = -1
            End If
        End If
        ' Passing Nothing for sMsg lets a caller skip the message.
        If Not sMsg Is Nothing Then sMsg = sMsg_Tmp
        Return nIndex

    End Function

    ''' <summary>
    ''' With bRefNo, pads the number to twice the digit shortfall. For example, with nHighestACRefNo
    ''' 120 and RefNo 7 the shortfall is 2, giving 4 spaces before "7 - title (250 kts)".
    ''' </summary>
    Friend Function ACListItem_ToString(ByRef ac As ACListItem, ByVal bRefNo As Boolean) As String

        Dim sACSrc As String
        Dim nPadChars, nLenRefNo As Integer

        If bRefNo Then
            sACSrc = ac.RefNo.ToString

            nLenRefNo = sACSrc.Length
            nPadChars = nHighestACRefNo.ToString.Length - nLenRefNo
            If nPadChars > 0 Then sACSrc = sACSrc.PadLeft(nPadChars + nPadChars + nLenRefNo, " "c)
            ' + Padchars to make up for "0" characters that do not show up on the list

            Return sACSrc & " - " & ac.Title & " (" & ac.Cruise.ToString & " kts)"
        Else
            ' This "(AC#" form is the one ExtractACRefNo_FromString searches for.
            Return ac.Title & " (AC#" & ac.RefNo.ToString & " - " & ac.Cruise.ToString & " kts)"
        End If

    End Function


    ''' <summary>
    ''' Reverses ACListItem_ToString. Returns 0 when the " (AC#" marker is absent.
    ''' </summary>
    Friend Function ExtractACRefNo_FromString(ByVal sListItem As String, ByVal bRefNo As Boolean) As Integer
        Dim nACRefNo As Integer
        Dim iTmp As Integer

        If bRefNo Then
            nACRefNo = MakeInt(sListItem, "Aircraft Ref. No.")

        Else
            iTmp = sListItem.IndexOf(" (AC#")
            If iTmp >= 0 Then
                ' Skips the five characters of " (AC#" so that parsing starts at the digits.
                nACRefNo = MakeInt(sListItem.Substring(iTmp + 5), "Aircraft Ref. No.")
            End If
        End If

        Return nACRefNo

    End Function

    ''' <summary>
    ''' Scans listAC_Main, not the listAC argument, and edits its entries in place.
    ''' </summary>
    Friend Sub FindPathsToACs(ByVal listAC As List(Of ACListItem), ByVal fFSVer As FSVersion)
        Dim ac As ACFileItem
        Dim listACFileItem As New List(Of ACFileItem)
        Dim listObjects_Tmp As New List(Of String)
        Dim lac As ACListItem
        Dim nIndex, nCruise As Integer
        Dim sListPath As List(Of String) = Nothing

        CollectAircraft.MakeAircraftList(sListPath, fFSVer, listACFileItem)

        For nIndex = 0 To listAC_Main.Count - 1
            lac = listAC_Main.Item(nIndex)
            ac = CollectAircraft.GetACFileItem(lac.Title, listACFileItem)
            ' A title without a matching installed aircraft gets an empty Path and keeps its
            ' cruise speed.
            lac.Path = ac.Folder
            If Not lac.Path = "" Then
                If GetAircraftCfgByPath(lac.Path, listObjects_Tmp) Then
                    If bUseACCfgCruiseSpeed Then
                        nCruise = GetCruiseSpeed(listObjects_Tmp)
                        ' The configured cruise speed is taken only when the option is on and a
                        ' positive speed was read.
                        If nCruise > 0 Then lac.Cruise = nCruise
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Compare_Title uses String.CompareTo, which is culture-sensitive. That differs from the
    ''' ordinal, case-insensitive title lookups.
    ''' </summary>
    Friend Sub SortACList(ByRef listAC As List(Of ACListItem), ByVal bRefno As Boolean)
        If bRefno Then
            listAC.Sort(New ACListItem.Compare_Refno)
        Else
            listAC.Sort(New ACListItem.Compare_Title)
        End If
        FPEditor.ACListChanged(0, True, -2)

    End Sub

    ''' <summary>
    ''' Rebuilds each entry from the installed aircraft of fTargetFSVer. Titles that could not be
    ''' restored are reported in one message at the end.
    ''' </summary>
    Friend Sub RestoreCruiseSpeeds()
        Dim ac As ACFileItem
        Dim listACFileItem As New List(Of ACFileItem)
        Dim lac As ACListItem
        Dim nIndex As Integer
        Dim sTitle, sMsg As String
        Dim listMsg As New List(Of String)
        Dim sListPath As List(Of String) = Nothing

        CollectAircraft.MakeAircraftList(sListPath, fTargetFSVer, listACFileItem)

        For nIndex = 0 To listAC_Main.Count - 1
            lac = listAC_Main.Item(nIndex)
            sTitle = lac.Title
            ac = CollectAircraft.GetACFileItem(sTitle, listACFileItem)
            If ac.Folder = "" Then
                sMsg = "Aircraft not found"
            Else
                sMsg = ""
                ' A For loop by index is used because assigning through the List indexer would
                ' invalidate a For Each enumerator. Passing nIndex as nMode replaces the entry in
                ' place. bRestoreCruiseSpeed True accepts the matching title. bUpdateList False
                ' defers the display refresh to one call after the loop.
                MakeACListItem(listAC_Main, lac.RefNo, ac.Cruise, ac.Title, ac.Folder, nIndex, sMsg, True, False)
            End If
            ' A failure from MakeACListItem comes back in sMsg.
            If Not sMsg = "" Then MakeUniqueList_Str(listMsg, sTitle & " - " & sMsg)
        Next
        FPEditor.ACListChanged(0, True, -2)
        If listMsg.Count > 0 Then
            sTitle = "Cruise speed was not restored for the following aircraft: " & UniqueListMsg(listMsg, True)
            OutputMsg(sTitle)
        Else
            MsgBox_NonModal("All cruise speeds restored.", , 2000, False)
        End If
    End Sub

    ''' <summary>
    ''' Picks the start index and the first new number, then hands off to RenumberAircraftFrom. With
    ''' no selection (iStart &lt;= 0), everything is renumbered.
    ''' </summary>
    Friend Sub RenumberAircraft(ByVal iStart As Integer, ByVal bByTitle As Boolean)
        'iStart = the highlighted index of aircraft to be renumbered

        Dim sInp As String
        Dim dTmp As Double
        Dim nNewStart, nMaxNewStart As Integer
        Dim bResponse As MsgBoxResult

        If iStart > 0 Then
            bResponse = MsgBox("Renumber starting at selected aircraft? Default (No) is renumber all.", MsgBoxStyle.YesNoCancel)
            If bResponse = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf bResponse = MsgBoxResult.No Then
                iStart = 0
            End If
        Else
            iStart = 0
        End If

        Do
            ' Keeps new numbers below 65535. For example, 100 aircraft starting at index 10 allows
            ' a first number of up to 65425.
            nMaxNewStart = 65535 - listAC_Main.Count - iStart
            sInp = InputBox("Please enter starting reference number as a whole number between 1 and " & nMaxNewStart.ToString & ".")
            If sInp = "" Then Exit Do
            dTmp = Val(sInp)
            nNewStart = CInt(dTmp)
            ' The CInt comparison rejects fractions: "2.5" gives 2, which differs from 2.5, so the
            ' entry is invalid. A blank entry or Cancel leaves the loop above.
            If nNewStart > nMaxNewStart Or nNewStart <= 0 Or Not nNewStart = dTmp Then
                MsgBox("Invalid entry")
            Else
                ' The title-order question appears only when bByTitle is True, because AndAlso
                ' short-circuits.
                RenumberAircraftFrom(nNewStart, iStart, bByTitle AndAlso MsgBox("Renumber in title sequence?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Each RefNo is renumbered from its position in listRefNo. The entry at iStart gets nStart,
    ''' the next gets nStart+1, and so on. Flight plans are remapped with the same positions.
    ''' </summary>
    Friend Sub RenumberAircraftFrom(ByVal nStart As Integer, ByVal iStart As Integer, ByVal bDoByTitle As Boolean)
        'nstart = starting reference number
        'iStart = the index of the aircraft to start renumbering from

        Dim lac As ACListItem
        Dim iTmp As Integer
        Dim idxFP As Integer
        Dim listRefNo As New List(Of Integer)
        Dim listOldRefNosNotInAircraftList As New List(Of Integer)
        Dim sLineNos As String = ""
        Dim fp As New ListFP.FPListItem

        ' Sorting first makes list position, and therefore the new number, follow title order.
        If bDoByTitle Then listAC_Main.Sort(New ACListItem.Compare_Title)

        For Each lac In listAC_Main
            listRefNo.Add(lac.RefNo)
        Next

        For idxFP = 0 To listFP_Main.Count - 1
            fp = listFP_Main.Item(idxFP)
            ' Records 1-based flight-plan line numbers whose aircraft number matches no list
            ' entry.
            If fp.ACRefNo > 0 AndAlso Not listRefNo.Contains(fp.ACRefNo) Then
                'need to back up old Refno with no corresponding aircraft in case they are needed, 
                sLineNos = sLineNos & (idxFP + 1).ToString & ", "
                listOldRefNosNotInAircraftList.Add(fp.ACRefNo)
            End If
        Next

        ' Orphan numbers go after all the aircraft, so they map to numbers past the last
        ' renumbered aircraft instead of being lost.
        listRefNo.AddRange(listOldRefNosNotInAircraftList)

        If sLineNos = "" OrElse MsgBox("The flight plans in the following lines use aircraft reference numbers to which no aircraft are assigned:" & vbCrLf & vbCrLf & sLineNos.Substring(0, sLineNos.Length - 2) _
                & vbCrLf & vbCrLf & "Proceed with renumbering anyway? ", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

            For iTmp = iStart - 1 To 0 Step -1
                ' Looks for an unrenumbered entry whose RefNo lies in the new range. For example,
                ' with 10 aircraft, iStart 4 and nStart 3, that range is 3 to 8. Ending with iTmp
                ' -1 means no clash was found, which is also the case when iStart is 0.
                If listAC_Main(iTmp).RefNo >= nStart And listAC_Main(iTmp).RefNo < listAC_Main.Count - iStart + nStart Then Exit For
            Next
            If iTmp < 0 OrElse MsgBox("Re-numbering from selected aircraft will result in duplicate aircraft reference numbers. Proceed anyway? ", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

                If nStart <= 0 Then nStart = 1

                For iTmp = 0 To listAC_Main.Count - 1
                    If iTmp >= iStart Then
                        ' listRefNo still holds the old numbers, so this rewrite does not disturb
                        ' the flight-plan remap below.
                        listAC_Main(iTmp).RefNo = listRefNo.IndexOf(listAC_Main(iTmp).RefNo) + nStart - iStart
                    End If
                Next
                For iTmp = 0 To listFP_Main.Count - 1
                    If listFP_Main(iTmp).ACRefNo > 0 Then
                        idxFP = listRefNo.IndexOf(listFP_Main(iTmp).ACRefNo)
                        If idxFP >= iStart Then
                            ' Flight plans whose aircraft sits before iStart keep their numbers.
                            listFP_Main(iTmp).ACRefNo = idxFP + nStart - iStart
                        End If
                    End If
                Next
                FPEditor.ACListChanged(1, True, -1)
                FPEditor.FPListChanged(1, True, -2)
            End If
        End If

        ' Runs even when the user cancelled, so the list always ends in RefNo order after a title
        ' renumber.
        If bDoByTitle Then listAC_Main.Sort(New ACListItem.Compare_Refno)

    End Sub

    ''' <summary>
    ''' Clone is a shallow MemberwiseClone. Because every field is a value type or an immutable
    ''' String, the copy shares no mutable state.
    ''' </summary>
    Friend Class ACListItem
        Implements ICloneable

        Public RefNo As Integer
        Public Title As String
        Public Cruise As Integer
        Public Valid As Boolean
        Public Radius_Parking As Integer
        Public Path As String

        Public Sub New()
            RefNo = 0
            Title = ""
            Cruise = 0
            Valid = False
            Radius_Parking = 0
            Path = ""
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function


        ' These are used in sorting operations that use the IComparer arguement
        Public Class Compare_Refno
            Implements IComparer(Of ACListItem)
            ''' <summary>
            ''' Gives ascending RefNo order, the order DeleteACListItem_List's BinarySearch expects
            ''' of a RefNo list.
            ''' </summary>
            Public Function Compare(ByVal x As ACListItem, ByVal y As ACListItem) As Integer Implements System.Collections.Generic.IComparer(Of ACListItem).Compare
                'Return ascending
                Return x.RefNo.CompareTo(y.RefNo)
            End Function
        End Class
        Public Class Compare_Title
            Implements IComparer(Of ACListItem)
            Public Function Compare(ByVal x As ACListItem, ByVal y As ACListItem) As Integer Implements System.Collections.Generic.IComparer(Of ACListItem).Compare
                'Return ascending
                Return x.Title.CompareTo(y.Title)
            End Function
        End Class
    End Class

End Module
