' Handles the flight-plan editor form's list controls and leg-entry boxes. Origin, destination,
' altitude and flight-number boxes are validated as they lose focus, and the time-zone controls
' are kept consistent with each other. The flight-plan, airport and leg list boxes share one
' pattern: a MouseMove handler records the row under the pointer in an iMouseOverItem_ field, and
' a Select...Item function later turns that row into the selection for double-click actions.
' Owner-draw handlers take their text from listFP_Main and listAC_Main by row index, so those
' lists and the controls' rows must stay aligned. Leg edits set bLegEdited and call
' EnableLegSaveButtons, and list changes are passed on through FPListChanged, ACListChanged and
' LGListChanged.
Option Explicit On

Imports AIFP2.Common
Imports AIFP2.Utilities

Partial Public Class FPEditor
    Inherits System.Windows.Forms.Form

    'Main Form

    'Aircraft Panel
    'Airports Panel
    'Legs Panel

    Friend WithEvents tbFN As System.Windows.Forms.TextBox
    ''' <summary>
    ''' tbFN and tbAlt are declared WithEvents so that tbFN_LostFocus and tbAlt_LostFocus can attach
    ''' to them through Handles clauses.
    ''' </summary>
    Friend WithEvents tbAlt As System.Windows.Forms.TextBox

#Region " Leg Editor Subs & Functions "
    ''' <summary>
    ''' Resolves the typed code in several steps: first by designator in listAP_Main, then by
    ''' designator in AirportList, then as the other code type. When the code is still unknown it
    ''' offers the Airport Editor. It then runs ValidateAirport, writes the accepted designator back
    ''' into the box and recalculates distance and ETA.
    ''' </summary>
    Private Sub tbAirports_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbOrig.LostFocus, tbDest.LostFocus
        'Validate orig or dest, depending on which sent this, and use it to make and place new LEG string in Leg Txt Box.

        Dim tb As TextBox = CType(sender, TextBox)
        Dim sAirport As String = tb.Text.Trim
        ' While a leg is being parsed into the boxes, focus changes must not trigger validation or
        ' recalculation, so the handler returns at once.
        If bParsingLeg Then Exit Sub

        ' An empty box, or text containing a question mark, is left as entered, and neither
        ' validation nor the bLegEdited update runs.
        If sAirport = "" Then
            Exit Sub
        ElseIf sAirport.IndexOf("?") <> -1 Then
            Exit Sub
        End If

        ' nAPIndex is kept for later: at the time-zone step, a value of -1 decides whether the
        ' missing-time-zone warning is shown.
        Dim nAPIndex As Integer = listAP.GetAPListIndex_Des(listAP_Main, sAirport)

        Dim iAirportIndex As Integer
        If nAPIndex = -1 Then
            iAirportIndex = listAirport.GetAirportIndex_Des(sAirport)
            If iAirportIndex = -1 Then
                ' When designators are IATA, a failed designator lookup is retried as ICAO. On a
                ' hit, the typed text is replaced by the result of GetAirportDes_ICAO for column 9
                ' of that airport's data row.
                If bUseIATA Then
                    iAirportIndex = listAirport.GetAirportIndex_ICAO(sAirport)
                    If iAirportIndex <> -1 Then
                        Dim APdata() As String = listAirport.GetAirportData_Index(iAirportIndex)
                        sAirport = listAirport.GetAirportDes_ICAO(APdata(9), False)
                    End If
                Else
                    ' When designators are not IATA, the retry is by IATA code. On a hit, the
                    ' typed text is replaced by column 9 of the matched row.
                    iAirportIndex = listAirport.GetAirportIndex_IATA(sAirport)
                    If iAirportIndex <> -1 Then
                        Dim APdata() As String = listAirport.GetAirportData_Index(iAirportIndex)
                        sAirport = listAirport.GetAirportData_Index(iAirportIndex)(9)
                    End If
                End If
            End If
        Else
            'The airportList Index is derived from the APList item.
            iAirportIndex = listAirport.GetAirportIndex_ICAO(listAP.GetAPListItem_Index(listAP_Main, nAPIndex).ICAO)
        End If

        ' No lookup matched, so the airport must be added to AirportList before the leg can use
        ' it. The message wording depends on whether listAirports_Temp already holds the code.
        If iAirportIndex = -1 Then  'Airport not located
            Dim sICAO As String = listAirport.GetAirportICAO(sAirport)
            Dim sMsg As String = """" & sICAO & """ is not in AirportList.dat, " & _
                                 "but must be for you to enter it into a flightplan. "

            ' BinarySearch needs listAirports_Temp sorted in the order AsciiCompare defines. A
            ' negative result means no match, and the Equals test confirms a case-insensitive hit.
            Dim i As Integer = listAirports_Temp.BinarySearch(sICAO, New AsciiCompare)
            If i >= 0 AndAlso _
                listAirports_Temp(i).Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then
                sMsg &= "Positional information from an earlier operation is available, but may not be reliable. The Airport Editor will be opened to allow you to confirm it."
            Else : sMsg &= "Do you wish to enter it now?"
            End If
            ' Yes opens the editor for the code. No blanks sAirport, so validation is skipped and
            ' bLegEdited ends up False.
            If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                OpenAirportEditor(sICAO)
            Else : sAirport = "" 'Case cancelled. unlikely, but...
            End If
        End If

        Dim sAirportdes As String
        If sAirport <> "" Then
            ' ValidateAirport returns the accepted designator, "*" when the text is kept but
            ' rejected, or "" when it is rejected outright.
            sAirportdes = ValidateAirport(listAP_Main, sAirport, False, True, False, fTargetFSVer, True)
            ' Only an outright rejection clears the box. A "*" result keeps the typed text so the
            ' user can correct it.
            If sAirportdes = "" Then
                tb.Text = ""
            End If
        Else : sAirportdes = ""
        End If
        ' On either failure result, focus is returned to the box, so the user cannot leave it with
        ' a rejected airport.
        If sAirportdes = "*" Or sAirportdes = "" Then
            'String is "loaded" but with error or blank so exit leaving text in textbox.
            tb.Focus()
        Else
            tb.Text = sAirportdes
            'Make sure StartLat etc matches leg 1 
            If sender Is tbOrig AndAlso lbLegs.SelectedIndex = 0 Then
                ' When the origin of the first leg changes, sStartsAtAirport_ICAO is updated so
                ' the plan's starting airport stays the same as leg 1's origin.
                sStartsAtAirport_ICAO = listAirport.GetAirportICAO(tbOrig.Text)
            End If
            'Calculate distance and ETA if country is known.
            ' The country must be known before Wind Triangle is run.
            If Time_and_TimeZones.TimeZoneKnown_Des(listAP_Main, sAirportdes) Then
                ' The time zone is known, so distance and ETA are computed with True as the
                ' argument.
                GetLegDistanceAndETA(True)
            Else
                ' The warning appears only for airports absent from listAP_Main, and only while
                ' local time is in use.
                If nAPIndex = -1 AndAlso chkLocalTime.Checked Then
                    MsgBox("No timezone information is available for this airport.  " & _
                           "Unknown airports or those for which the time zone is unavailable " & _
                           "will be handled as if local time is UTC.")
                End If
                ' Without a known time zone, distance and ETA are still computed if AirportList
                ' has the airport. The argument is True only when local time is off.
                If listAirport.GetAirportIndex_Des(sAirportdes) <> -1 Then
                    GetLegDistanceAndETA(Not chkLocalTime.Checked)
                End If
            End If
            ' A destination entered before any origin cannot produce a distance, so the user is
            ' told why nothing was calculated.
            If sender Is tbDest Then
                If tbOrig.Text = "" Then
                    MsgBox("Distance, duration andalso ETA cannot be calculated until starting airport is specified.")
                End If
            End If
        End If
        ' bLegEdited follows sAirport, not the validated designator. A rejected entry therefore
        ' still counts as an edit, and only a blank box or a declined editor prompt clears the
        ' flag.
        bLegEdited = (sAirport <> "")
        EnableLegSaveButtons()
    End Sub
    ''' <summary>
    ''' An empty altitude is allowed. Otherwise the text is converted with MakeInt and checked, and
    ''' any message is shown without returning focus to the box.
    ''' </summary>
    Private Sub tbAlt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbAlt.LostFocus
        If tbAlt.Text <> "" Then
            Dim sErrLG As String = ValidateAltitude(MakeInt(tbAlt.Text, "Altitude"))
            If sErrLG <> "" Then
                MsgBox(sErrLG)
            End If
        End If
    End Sub
    ''' <summary>
    ''' ValidateFN returns an error message, or an empty string when the flight number passes. sFN
    ''' is reused to hold that message, and focus goes back to the box on error.
    ''' </summary>
    Private Sub tbFN_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFN.LostFocus
        Dim sFN As String = tbFN.Text
        If sFN <> "" Then
            sFN = ValidateFN(sFN)
            If sFN <> "" Then
                MsgBox(sFN)
                tbFN.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Despite its name, this handler is bound to MouseClick on rbF and rbR. Only clicks by the
    ''' user mark the leg as edited, and changes to Checked made in code do not.
    ''' </summary>
    Private Sub rbATC_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles rbF.MouseClick, rbR.MouseClick
        bLegEdited = True
        EnableLegSaveButtons()
    End Sub
    ''' <summary>
    ''' Keeps bUseLocalTime, bUseSummerTime, sTimeZone and nTimeZoneOffset in step with whichever
    ''' control raised the event, then redraws and re-enables the controls.
    ''' </summary>
    Private Sub TimeZoneChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkLocalTime.CheckedChanged, rbStdTime.CheckedChanged, _
        rbSumTime.CheckedChanged, cbTimeZone.SelectedIndexChanged

        'Case: chkLocalTime changed
        If sender Is chkLocalTime Then
            ' Local time is refused while any sub-24-hour period is checked. Setting
            ' chkLocalTime.Checked back to False raises CheckedChanged again, so this handler
            ' re-enters with the box cleared.
            If chkLocalTime.Checked Then
                If rb1Hr.Checked Or rb2Hr.Checked Or rb4Hr.Checked Or _
                    rb6Hr.Checked Or rb8Hr.Checked Or rb12Hr.Checked Then
                    MsgBox("A sub-24 hr. flight plan is in the editor.  Sub-24 hr flight plans cannot use local time.")
                    chkLocalTime.Checked = False
                ElseIf Not rbSumTime.Checked Then
                    ' Turning local time on with neither radio button checked selects standard
                    ' time. That change raises rbStdTime's CheckedChanged, which updates
                    ' bUseSummerTime through the last branch.
                    rbStdTime.Checked = True
                End If
            End If
            ' Read after the possible revert above, so the flag reflects the box's final state.
            bUseLocalTime = chkLocalTime.Checked
            'Case: CbTimeZone changed
        ElseIf sender Is cbTimeZone Then
            ' With no selected time zone, sTimeZone becomes "" and nTimeZoneOffset becomes 0.
            ' Otherwise both are taken from the selected TimeZone item.
            If cbTimeZone.SelectedIndex <> -1 Then
                sTimeZone = CType(cbTimeZone.SelectedItem, Time_and_TimeZones.TimeZone).Description
                nTimeZoneOffset = CType(cbTimeZone.SelectedItem, Time_and_TimeZones.TimeZone).Offset
            Else
                sTimeZone = ""
                nTimeZoneOffset = 0
            End If
            'Case: SumTime or StdTime Changed
        Else : bUseSummerTime = rbSumTime.Checked
        End If
        ' RefreshAll runs after every change, so list text that depends on the time settings, such
        ' as the UTC suffix in APListItem_String, is rebuilt.
        RefreshAll()

        EnableTimeZoneSelection()
    End Sub
    ''' <summary>
    ''' Local time can be switched on only when UnknownLocalTimeInLGList finds no problem legs. The
    ''' standard/summer radios work only while local time is both enabled and checked. The fixed
    ''' time-zone combo is enabled only while local time is off.
    ''' </summary>
    Private Sub EnableTimeZoneSelection()
        chkLocalTime.Enabled = (ListLG.UnknownLocalTimeInLGList(listLG_Main) = False)
        rbStdTime.Enabled = chkLocalTime.Enabled And chkLocalTime.Checked
        rbSumTime.Enabled = chkLocalTime.Enabled And chkLocalTime.Checked
        cbTimeZone.Enabled = Not chkLocalTime.Checked
    End Sub
#End Region
#Region " FPList Subs & Functions "
    ''' <summary>
    ''' Relies on iMouseOverItem_FP, which is set by lbFP_MouseMove. Clearing SelectedIndices first
    ''' leaves exactly one row selected.
    ''' </summary>
    Private Function SelectFPItem() As Integer
        'If there is an item under the cursor, select it, and return listindex, else return -1
        If iMouseOverItem_FP >= 0 Then
            lbFP.SelectedIndices.Clear()
            lbFP.SelectedIndex = iMouseOverItem_FP
            Return iMouseOverItem_FP
        Else : Return -1
        End If
    End Function
    ''' <summary>
    ''' Tracks the row under the pointer and rebuilds the tooltip only when that row changes. Moving
    ''' over empty space sets the row to -1, so a double-click there does nothing.
    ''' </summary>
    Private Sub lbFP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbFP.MouseMove
        Dim Index As Integer = lbFP.IndexFromPoint(e.X, e.Y)
        If Index >= 0 Then
            If Index <> iMouseOverItem_FP Then
                iMouseOverItem_FP = Index
                If bToolTips Then
                    Using g As System.Drawing.Graphics = lbFP.CreateGraphics
                        ' A tooltip is needed only when the row's text is wider than the list's
                        ' width less 20 pixels, i.e. when it would be clipped.
                        If CInt(g.MeasureString(lbFP.Items(iMouseOverItem_FP).ToString, lbFP.Font).Width) > _
                                lbFP.Size.Width - 20 Then
                            ' The tooltip shows the plan in tabular form, built from listFP_Main
                            ' at the same index as the row. This relies on the list and the rows
                            ' staying aligned.
                            tt.SetToolTip(lbFP, ListFP.FormatFP_Tabular(File_Handling.FPListItemToFileLine(listFP_Main(Index), False, True), False))
                        Else
                            ' Rows that fit clear the tooltip, so text from a previous long row is
                            ' not left showing.
                            tt.SetToolTip(lbFP, "")
                        End If
                    End Using
                End If
            End If
        Else
            iMouseOverItem_FP = -1
        End If
    End Sub
    ''' <summary>
    ''' Plans with a positive ACRefNo open through OpenFPListItem. Zero or negative values go to
    ''' OpenFPTextEditor.
    ''' </summary>
    Private Sub lbFP_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbFP.MouseDoubleClick
        If SelectFPItem() < 0 Then Exit Sub

        If listFP_Main(iMouseOverItem_FP).ACRefNo > 0 Then
            OpenFPListItem()
        Else
            OpenFPTextEditor()
        End If
    End Sub
    Private Sub lbFP_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbFP.SelectedIndexChanged
        FPListChanged(0, False, -1)
    End Sub
    ''' <summary>
    ''' Deletes every selected plan after confirmation, then refreshes the list once.
    ''' </summary>
    Private Sub DeleteSelectedListItem_FP()
        Dim sh As Windows.Forms.ListBox.SelectedIndexCollection = lbFP.SelectedIndices
        If sh.Count = 0 Then
            MsgBox("No item is selected in the Flight Plan List.")
            Exit Sub
        End If
        Dim i As Integer
        ' The selected indices are copied into al so the deletion loop works from a fixed
        ' snapshot.
        Dim al As New List(Of Integer)
        For i = 0 To sh.Count - 1
            al.Add(sh(i))
        Next
        Dim sText As String = "the selected Flight Plan List item is"
        If sh.Count > 1 Then
            sText = "all selected Flight Plans List items are"
        End If
        If MsgBox("Please confirm that " & sText & " to be deleted.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            ' Deleting from the highest index down keeps lower indices valid. With rows 2 and 5
            ' selected, row 5 goes first; deleting row 2 first would shift the old row 5 to 4.
            For i = al.Count - 1 To 0 Step -1
                ' The index of currentFP is looked up again on each pass. If the plan being
                ' deleted is the one loaded in the editor, its base data is cleared first.
                If al(i) = ListFP.GetFPListIndex_Item(listFP_Main, currentFP) Then ClearBaseData()
                ListFP.DeleteFPListItem_Index(listFP_Main, al(i), True)
            Next
            FPListChanged(1, True, -1)
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 when more than one row is selected, and otherwise SelectedIndex. That is also -1
    ''' when nothing is selected, so only the optional message tells the two cases apart.
    ''' </summary>
    Private Function CheckMultiFPListItemsSelected(ByVal bErrMsg As Boolean) As Integer
        'FPList Control is not set up for multiselect, but just in case

        If lbFP.SelectedIndices.Count > 1 Then
            If bErrMsg Then
                MsgBox("Multiple Flight Plan List items selected. Please select only one.")
            End If
            Return -1
        End If
        Return lbFP.SelectedIndex
    End Function
    ''' <summary>
    ''' Prefixes a 1-based number, padded with two spaces per missing digit so the numbers line up.
    ''' With 120 plans, index 4 gives s1 "5" and iSpaces 2, so the text starts with four spaces then
    ''' "(5) ". Out-of-range indices give "".
    ''' </summary>
    Private Function FPListItem_String(ByVal iIndex As Integer) As String
        If iIndex >= 0 And _
            iIndex < listFP_Main.Count Then
            Dim s1 As String = (iIndex + 1).ToString
            Dim iSpaces As Integer = (listFP_Main.Count.ToString.Length - s1.Length)
            Return "".PadLeft(iSpaces + iSpaces, " "c) & "(" & s1 & ") " & ListFP.listFP_ToString(iIndex)
        Else : Return ""
        End If
    End Function
    ''' <summary>
    ''' The drawn text comes from listFP_ToString(e.Index), not from the list box item. White text
    ''' on the highlight colour marks selected rows, and black on the window colour marks the rest.
    ''' </summary>
    Private Sub lbFP_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbFP.DrawItem
        If e.Index >= 0 And e.Index < listFP_Main.Count Then
            Dim cbrush As System.Drawing.Brush
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Highlight, e.Bounds)
                cbrush = System.Drawing.Brushes.White
            Else
                e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Window, e.Bounds)
                cbrush = System.Drawing.Brushes.Black
            End If
            e.DrawBackground()
            e.Graphics.DrawString(ListFP.listFP_ToString(e.Index), e.Font, cbrush, e.Bounds, StringFormat.GenericDefault)
            e.DrawFocusRectangle()
        End If
    End Sub
#End Region
#Region " ACList Subs & Functions "
    ''' <summary>
    ''' Setting cbAC.SelectedIndex raises cbAC_SelectedIndexChanged, which recalculates the leg and
    ''' may replace the tail number.
    ''' </summary>
    Private Function SelectACItem() As Integer
        'If there is an item under the cursor, select it, and return listindex, else return -1
        If iMouseOverItem_AC >= 0 Then
            cbAC.SelectedIndex = iMouseOverItem_AC
            Return iMouseOverItem_AC
        End If
        Return -1
    End Function
    ''' <summary>
    ''' When nothing is selected, a new blank ACListItem is returned instead of Nothing. Callers can
    ''' read its fields directly, and DeleteACListItem_Selected treats its non-positive RefNo as "no
    ''' selection".
    ''' </summary>
    Private Function GetACListItem_Selected() As listAC.ACListItem
        Dim i As Integer = cbAC.SelectedIndex
        If i >= 0 Then
            Return listAC_Main(i)
        End If
        Return New listAC.ACListItem
    End Function
    Private Sub DeleteACListItem_Selected()
        'Deletes aircraft currently shown in Aircraft Combobox

        Dim nRefNo As Integer = GetACListItem_Selected.RefNo
        If nRefNo <= 0 Then ' no selection gives a new item, RefNo 0
            MsgBox("No aircraft is currently selected")
        Else
            If MsgBox("Please confirm AC#" & _
                nRefNo.ToString & " is to be deleted", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

                listAC.DeleteACListItem_RefNo(listAC_Main, nRefNo, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Accepts either "AC#12" or "12" and selects that aircraft by number.
    ''' </summary>
    Private Function SelectACListItemByRefNo(ByVal sRefNo As String) As Integer
        Return SelectACListItem_RefNo(ExtractACRefNo(sRefNo))
    End Function
    Private Function SelectACListItem_RefNo(ByVal nRefNo As Integer) As Integer
        'This both selects and DISPLAYS ACList item if it exists

        Dim iACListIndex As Integer = listAC.GetACListIndex_RefNo(listAC_Main, nRefNo)
        ' The selection changes only when the number is found and its index exists in the combo.
        ' Otherwise the current selection is left as is and returned.
        If Not iACListIndex = -1 And iACListIndex < cbAC.Items.Count Then
            cbAC.SelectedIndex = iACListIndex
        End If
        Return cbAC.SelectedIndex
    End Function
    Private Function ExtractACRefNo(ByVal sRefNo As String) As Integer
        If sRefNo.StartsWith("AC#", StringComparison.OrdinalIgnoreCase) Then
            ' A space is appended before Substring(3), so bare "AC#" does not fail. For example,
            ' "AC#  17" becomes "  17 ", which trims to "17" and converts to 17.
            sRefNo = (sRefNo & " ").Substring(3).Trim
        Else : sRefNo = sRefNo.Trim
        End If
        Return MakeInt(sRefNo, "Ref. No.")
    End Function
    Private Function GetDefaultACRegNo() As String
        ' The default registration comes from the selected aircraft's Title. With no selection,
        ' the blank item's Title is used.
        Return AircraftCfg.GetRegNo(GetACListItem_Selected.Title, fTargetFSVer)
    End Function
    Private Sub ClearListSelection_AC()
        'Called after AC change and IMAG.
        'Makes sure aircraft textboxes reflect selected item  in listAC.lbAC
        cbAC.SelectedIndex = -1
        cbAC.Text = ""
    End Sub
    Private Sub SetListTextBoxText_AC(ByVal sText As String)
        ' Typed text is shown in red. cbAC_DropDown sets the colour back to black.
        cbAC.ForeColor = Color.Red
        cbAC.Text = sText
    End Sub
    Private Sub cbAC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAC.SelectedIndexChanged
        ' BaseDataChanged is skipped while a leg is being parsed. Distance and endurance are
        ' recalculated for the new aircraft in either case.
        If Not bParsingLeg Then BaseDataChanged()
        GetLegDistanceAndETA(True) 'calc distance and endurance based on new AC

        ' The tail number is replaced by the aircraft's default when it is blank, or when
        ' bUserRegNo is False.
        If tbTailNumber.Text.Trim = "" Or Not bUserRegNo Then
            tbTailNumber.Text = GetDefaultACRegNo()
        End If
    End Sub
    Private Sub cbAC_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAC.DropDown
        'DropDown is triggered by MouseClick or arrow selection from the tbAC.txt box.
        Dim dWidth As Integer = cbAC.Width          ' set it to the normal width
        ' Measures every item to find the widest. dWidth starts at the combo's own width and only
        ' grows.
        Using g As System.Drawing.Graphics = cbAC.CreateGraphics
            Dim iWidth As Integer
            For Each s As String In cbAC.Items
                iWidth = CInt(g.MeasureString(s, cbAC.Font).Width)
                If iWidth > dWidth Then dWidth = iWidth
            Next
        End Using
        ' Because dWidth is never less than cbAC.Width, this test always passes, so the list drops
        ' down at least 25 pixels wider than the box. For example, a 200-pixel box with a
        ' 260-pixel item gets a 285-pixel list.
        If dWidth > cbAC.Width - 25 Then    '25 subtracted empirically.
            cbAC.DropDownWidth = dWidth + 25
        End If

        cbAC.ForeColor = Color.Black

    End Sub
    ''' <summary>
    ''' The strings are built in listAC_Main order, so the positions returned by SelectFromList are
    ''' listAC_Main indices. A Nothing or empty result deletes nothing.
    ''' </summary>
    Friend Sub DeleteMultiACListItems(ByVal bRefNo As Boolean)
        'Called when user clicks on "Delete Multiple Records" on the right click menu. User can select one or more records to be deleted.

        Dim sAL As New List(Of String)
        For Each ACI As listAC.ACListItem In listAC_Main
            sAL.Add(listAC.ACListItem_ToString(ACI, bRefNo))
        Next
        Dim iSH As List(Of Integer) = _
            SelectFromList.Open("Select Aircraft to be Deleted", sAL, Nothing, "Delete Selected  Aircraft", "", "", SelectionMode.MultiExtended, New Point, False, "", Nothing, Nothing)
        If iSH IsNot Nothing AndAlso iSH.Count > 0 Then
            Dim sS As String = "the selected aircraft is"
            If iSH.Count > 1 Then sS = "all selected aircraft are"
            If MsgBox("Please confirm that " & sS & " to be deleted.", _
                MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Dim iRef As Integer
                ' The indices are walked from last to first, so when they are in ascending order,
                ' earlier deletions do not shift the ones still to be deleted.
                For iRef = iSH.Count - 1 To 0 Step -1
                    listAC.DeleteACListItem_Index(listAC_Main, iSH(iRef), True)
                Next
                ACListChanged(0, True, -1)
            End If
        End If
    End Sub
    Private Sub cbAC_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbAC.DrawItem
        Dim aci As listAC.ACListItem
        Dim cbrush As Brush = Brushes.Black
        If e.Index >= 0 And e.Index < listAC_Main.Count Then
            e.DrawBackground()
            aci = listAC_Main(e.Index)
            ' When bShowMissingACs is set, aircraft with an empty Path are drawn in red, even when
            ' selected.
            If aci.Path = "" And bShowMissingACs Then
                cbrush = Brushes.Red
            ElseIf (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                cbrush = Brushes.White
            Else : cbrush = Brushes.Black
            End If
            e.DrawBackground()
            ' rbRefNo.Checked chooses the format used for the text of each row.
            e.Graphics.DrawString(listAC.ACListItem_ToString(aci, rbRefNo.Checked), e.Font, cbrush, e.Bounds, StringFormat.GenericDefault)
            e.DrawFocusRectangle()
        End If
    End Sub
#End Region
#Region " Airports Subs & Functions "
    ''' <summary>
    ''' Same pattern as SelectFPItem, using iMouseOverItem_AP set by lbAP_MouseMove.
    ''' </summary>
    Private Function SelectAPItem() As Integer
        'If there is an item under the cursor, select it, and return listindex, else return -1
        If iMouseOverItem_AP >= 0 Then
            lbAP.SelectedIndices.Clear()
            lbAP.SelectedIndex = iMouseOverItem_AP
            Return iMouseOverItem_AP
        Else : Return -1
        End If
    End Function
    ''' <summary>
    ''' Maps a list box row to a listAP_Main index by looking up the row's text as a designator, not
    ''' by position.
    ''' </summary>
    Private Function GetAPListIndex_lbIndex(ByVal iIndex As Integer) As Integer
        Return listAP.GetAPListIndex_Des(listAP_Main, lbAP.Items(iIndex).ToString)
    End Function
    Private Function CheckMultiAPListItemsSelected(ByVal bErrMsg As Boolean) As Integer
        Dim iSC As Integer = lbAP.SelectedIndices.Count
        If iSC > 1 Then
            If bErrMsg Then
                MsgBox("Multiple Airports selected. Please select only one.")
            End If
            Return -1
        End If
        Return lbAP.SelectedIndex
    End Function
    ''' <summary>
    ''' Only rows too wide for the list, less 20 pixels, set a tooltip, and it shows the row's own
    ''' text.
    ''' </summary>
    Private Sub lbAP_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbAP.MouseMove
        Dim Index As Integer = lbAP.IndexFromPoint(e.X, e.Y)
        If Index >= 0 Then
            If Index <> iMouseOverItem_AP Then
                iMouseOverItem_AP = Index
                If bToolTips Then
                    Using g As System.Drawing.Graphics = lbAP.CreateGraphics
                        If CInt(g.MeasureString(lbAP.Items(iMouseOverItem_AP).ToString, lbAP.Font).Width) > _
                                lbAP.Size.Width - 20 Then
                            tt.SetToolTip(lbAP, lbAP.Items(Index).ToString)
                        End If
                    End Using
                End If
            End If
        Else : iMouseOverItem_AP = -1
        End If
    End Sub
    ''' <summary>
    ''' Shows the airport's stored details, then compares it with AirportList. If it is absent
    ''' there, the user may add it; if the entries differ, the user may replace the list entry with
    ''' the AirportList data.
    ''' </summary>
    Private Sub lbAP_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbAP.DoubleClick
        If SelectAPItem() < 0 Then Exit Sub
        Dim APi As listAP.APListItem = listAP.GetAPListItem_Index(listAP_Main, GetAPListIndex_lbIndex(lbAP.SelectedIndex))
        If APi IsNot Nothing Then
            Dim s As String = "Airport Designator(s) - ICAO: " & APi.ICAO
            If APi.IATA <> "" Then s &= "   IATA: " & APi.IATA
            s &= vbCrLf & "City - "
            If APi.City <> "" Then
                s &= APi.City
            Else : s &= "unknown"
            End If
            s &= "   Name - "
            If APi.Name <> "" Then
                s &= APi.Name & vbCrLf
            Else : s &= "unknown"
            End If

            If APi.PositionKnown Then
                s &= vbCrLf & "Position - Lat: " & Utilities.RadiansToDDMMmm(APi.Latitude, True) & _
                    "   Lon: " & Utilities.RadiansToDDMMmm(APi.Longitude, False)
                ' Elevation is shown in metres and in feet, using a factor of 3.28. For example,
                ' 100 gives "100.0m." and "328ft.".
                s &= vbCrLf & "Elevation - " & Format(APi.Elevation, "#0.0") & "m.   " & _
                    CInt(APi.Elevation * 3.28).ToString & "ft."
                If APi.HasUTCOffset Then
                    ' The offsets are divided by 60 for display, so a stored 330 shows as 5.5.
                    s &= vbCrLf & "UTC Offsets - Standard: " & Format(APi.UTCOffset_Std / 60, "0.#") & _
                        "   Summer: " & Format(APi.UTCOffset_Sum / 60, "0.#")
                Else : s &= vbCrLf & "UTC Offsets - not available"
                End If
            Else : s &= vbCrLf & "Position, Elevation and  Time Offsets - unknown"
            End If

            Dim iAPIndex As Integer = listAirport.GetAirportIndex_ICAO(APi.ICAO)
            If iAPIndex = -1 Then
                If MsgBox(s & vbCrLf & vbCrLf & "This airport is not in ""AirportList.dat"".  Do you wish to add it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    OpenAirportEditor(APi.ICAO)
                End If
            Else
                Dim arrAPdata() As String = listAirport.GetAirportData_Index(iAPIndex)
                ' The match test compares City and Name, case-insensitively, against columns 2 and
                ' 3 of the AirportList row.
                If APi.City.Equals(arrAPdata(2), StringComparison.OrdinalIgnoreCase) And _
                    APi.Name.Equals(arrAPdata(3), StringComparison.OrdinalIgnoreCase) Then
                    MsgBox(s)
                Else
                    If MsgBox(s & vbCrLf & vbCrLf & "This airport is in ""AirportList.dat"" but its position is different. " & _
                              "Do you want to use the one in ""AirportList.dat""?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' The replacement item is built from the AirportList row and placed at the
                        ' list box's selected index.
                        listAP.PutAPItemInList(listAP_Main, listAP.MakeAPListItemFromAirport(arrAPdata), lbAP.SelectedIndex, False, True)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends a UTC suffix only when the airport has offsets and bShowAP_UTCOffset is set. The
    ''' standard or summer value is chosen by rbStdTime. For example, -300 gives " - [UTC-5]", 60
    ''' gives " - [UTC+1]", and 0 gives " - [UTC]".
    ''' </summary>
    Private Function APListItem_String(ByVal iIndex As Integer) As String
        If iIndex >= 0 And iIndex < listAP_Main.Count Then
            Dim iOffset As Integer
            Dim sUTCt As String = ""
            Dim MPi As listAP.APListItem = listAP_Main(iIndex)
            If MPi.HasUTCOffset And bShowAP_UTCOffset Then
                If rbStdTime.Checked Then
                    iOffset = MPi.UTCOffset_Std
                Else : iOffset = MPi.UTCOffset_Sum
                End If
                If iOffset <> 0 Then
                    If iOffset > 0 Then sUTCt = "+"
                    sUTCt &= Format(iOffset / 60, "#0.##")
                End If
                sUTCt = " - [UTC" & sUTCt & "]"
            End If
            Return listAP.GetAPName_Index(listAP_Main, iIndex) & sUTCt
        Else : Return ""
        End If
    End Function
#End Region
#Region " Legs Subs & Functions "
    ''' <summary>
    ''' Same pattern as SelectFPItem, using iMouseOverItem_LG.
    ''' </summary>
    Private Function SelectLGItem() As Integer
        'If there is an item under the cursor, select it, and return listindex, else return -1
        If iMouseOverItem_LG >= 0 Then
            lbLegs.SelectedIndices.Clear()
            lbLegs.SelectedIndex = iMouseOverItem_LG
            Return iMouseOverItem_LG
        Else : Return -1
        End If
    End Function
    Private Sub lbLegs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbLegs.MouseDown
        'Change occurs here, not at SelectedItemChanged if called from within handler because
        ' LostFocus() ValidateTextBoxes is defaulting LEGS control.SelectedIndexChanged to current- 1 w/e

        iMouseOverItem_LG = lbLegs.IndexFromPoint(e.X, e.Y)
        ' Acts only when a different row is clicked while exactly one row is selected, so repeat
        ' clicks and multi-selection are ignored.
        If iMouseOverItem_LG <> iLastSelectedLG AndAlso lbLegs.SelectedIndices.Count = 1 Then

            ' If the leg being edited cannot be left yet, the selection goes back to the previous
            ' leg and that leg stays current.
            If Not OKforNewLeg() Then
                lbLegs.SelectedIndex = iLastSelectedLG
                iMouseOverItem_LG = iLastSelectedLG
            End If

            iLastSelectedLG = iMouseOverItem_LG
            ' The display-control list is rebuilt, honouring the consolidate option, before
            ' LGListChanged redraws with the newly chosen leg.
            ListLG.MakeLGDisplayCtrlList(listLG_Main, listLG_DpyCtrl, chkConsolidate.Checked)
            LGListChanged(-1, True, iMouseOverItem_LG)

        End If
    End Sub
    Private Sub lbLegs_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbLegs.MouseDoubleClick
        ' A double-click on empty space clears the leg editor's state. On a row, the leg is parsed
        ' into the edit boxes only when legs exist and exactly one is selected, and focus then
        ' goes to the flight-number box.
        If SelectLGItem() < 0 Then
            iLegInEditor = -1
            bLegEdited = False
        ElseIf listLG_DpyCtrl.Count > 0 _
            AndAlso CheckMultiLGListItemsSelected(True) <> -1 Then
            ParseLeg()
            tbFN.Focus()
        End If
        LGListChanged(0, False, -2)
    End Sub
    Private Sub lbLegs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbLegs.SelectedIndexChanged
        'Need to worry about nlegs becoming zero followiung delete leg, to make sure rbTS is enabled
        'need to worry about clicking on a saved new leg to edit when nleg text is at last nleg - no!
        LGListChanged(0, False, -2)
    End Sub
#End Region


End Class
