''' <summary>
''' Provides a single find-and-replace dialog that searches or edits the flight plans shown in the
''' editor's list. The user picks a field and a comparison, and the search and replace text is
''' normalised when either box loses focus. EnableControls reruns on activation, on loading, on
''' edits and after each search, so the buttons track the chosen field and the editor's current
''' selection. The single click handler turns each plan into a comma-separated line and tests the
''' chosen column. It then either selects the matches or rebuilds the plans from the edited line and
''' puts them back in the main list.
''' </summary>
Public Class FPFindReplace

    ''' <summary>
    ''' Holds the only open instance, so that Open can reuse it instead of creating a second dialog.
    ''' </summary>
    Private Shared frmFPFindReplace As FPFindReplace = Nothing
    Private bFound As Boolean = False

    ''' <summary>
    ''' Creates and shows the dialog on first use and only brings it to the front afterwards.
    ''' </summary>
    Public Shared Sub Open()
        If frmFPFindReplace Is Nothing Then
            frmFPFindReplace = New FPFindReplace
            frmFPFindReplace.Show()
        Else
            frmFPFindReplace.Activate()
        End If
    End Sub

    Public Shared Sub CloseDialog()
        If frmFPFindReplace IsNot Nothing Then frmFPFindReplace.Close()
    End Sub

    ''' <summary>
    ''' Clears the shared reference when the form closes, so that the next Open builds a fresh form
    ''' instead of touching a disposed one.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormClosing
        frmFPFindReplace.Dispose()
        frmFPFindReplace = Nothing
    End Sub

    Private Sub Form_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        EnableControls()
    End Sub

    Private Sub FPFindReplace_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Fields As Integer()
        Dim i As Integer
        Dim FieldNames As String()
        Dim FieldNumeric As Boolean()

        ' Each field number is also the column offset into the flight plan's file line, so these
        ' three arrays must stay in step with each other and with that column order.
        Fields = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10}
        FieldNames = {"AC#", "Tail/Reg #", "Activity level", "Repeat period", "FP Type", "Dep. Time", _
                          "Arr. Time", "Altitude", "ATC Callsign", "Flight #", "Destination"}
        FieldNumeric = {True, False, True, True, False, False, False, True, False, True, False}

        For i = 0 To UBound(Fields)
            cbField.Items.Add(New FindInFP(Fields(i), FieldNames(i), FieldNumeric(i)))
        Next i

        rbEQ.Checked = True
        ' Places the dialog 300 pixels to the right of the editor's left edge.
        Me.Left = FPEditor.frmFPEditor.Left + 300
        EnableControls()
    End Sub

    ''' <summary>
    ''' Only numeric fields allow ordering comparisons; text fields allow only equality, and
    ''' equality needs a field to be chosen.
    ''' </summary>
    Private Sub EnableControls()
        Dim Numeric As Boolean
        If cbField.SelectedIndex <> -1 Then
            Numeric = DirectCast(cbField.SelectedItem, FindInFP).Numeric
            rbEQ.Enabled = True
        Else
            Numeric = False
            rbEQ.Enabled = False
        End If

        rbLT.Enabled = Numeric
        rbLE.Enabled = Numeric
        rbGE.Enabled = Numeric
        rbGT.Enabled = Numeric

        ' Numeric now means a search can run: either the field is numeric, or equality is checked
        ' and available. A text field left with Less Than checked therefore disables every action
        ' button.
        Numeric = Numeric Or (rbEQ.Checked And rbEQ.Enabled)

        btnFind.Enabled = Numeric
        btnFindAll.Enabled = Numeric
        ' Find Next starts after the current selection, so it needs exactly one selected plan;
        ' Replace works on the selected plans and needs replacement text.
        btnFindNext.Enabled = Numeric And FPEditor.frmFPEditor.lbFP.SelectedIndices.Count = 1
        btnReplace.Enabled = Numeric And FPEditor.frmFPEditor.lbFP.SelectedIndices.Count > 0 And tbReplace.Text <> ""
    End Sub

    Private Sub cbField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbField.SelectedIndexChanged, tbFind.TextChanged, tbReplace.TextChanged
        EnableControls()
    End Sub

    ''' <summary>
    ''' Brings the typed value into the form the file line uses, so that comparisons and
    ''' replacements match stored text.
    ''' </summary>
    Private Sub Field_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFind.LostFocus, tbReplace.LostFocus
        Dim Quantity As Integer
        Dim Field As Integer
        Dim Temp As String = ""
        Dim Q As Boolean = False

        If cbField.SelectedIndex <> -1 Then
            Field = DirectCast(cbField.SelectedItem, FindInFP).Field

            If sender Is tbFind Then    'temporary in case user runs only FindInFP on selected field
                Temp = tbFind.Text
            Else
                Temp = tbReplace.Text
            End If

            ' For example, "737" for the aircraft field becomes "AC#737", and "50" for the
            ' activity field becomes "50%".
            If Field = 0 Then
                If Not Temp.StartsWith("AC#", StringComparison.OrdinalIgnoreCase) Then
                    Temp = "AC#" + Temp
                End If
            ElseIf Field = 2 Then
                If Not Temp.EndsWith("%") Then
                    Temp = Temp + "%"
                End If
            ElseIf Field = 3 Then
                ' Any value starting with "w" becomes "Week". Otherwise the value is read as an
                ' integer, so "12" becomes "12Hr"; a result of zero or less leaves the text as
                ' typed.
                If Temp.StartsWith("w", StringComparison.OrdinalIgnoreCase) Then
                    Temp = "Week"
                Else
                    Quantity = Utilities.MakeInt(Temp, "Repeat")
                    If Quantity > 0 Then Temp = Quantity.ToString + "Hr"
                End If
            ElseIf Field = 4 Then
                If Temp.StartsWith("I", StringComparison.OrdinalIgnoreCase) Then
                    Temp = "IFR"
                ElseIf Temp.StartsWith("V", StringComparison.OrdinalIgnoreCase) Then
                    Temp = "VFR"
                Else
                    MsgBox("Value must start with either ""I"" or ""V"".")
                    Q = True
                End If
            ElseIf Field = 3 Then
                If Temp.Equals("f", StringComparison.OrdinalIgnoreCase) OrElse _
                    Temp.Equals("r", StringComparison.OrdinalIgnoreCase) Then
                    Temp = Temp.ToUpper
                Else
                    MsgBox("Value must be either ""F"" or ""R"".")
                    Q = True
                End If
            ElseIf Field = 1 And Temp.StartsWith("@") Then
                MsgBox("The ""@"" symbol is not used by AI Flight Planner.")
                Q = True
            End If
        End If  'cbField.SelectedIndex <> -1

        ' When a value is rejected, the box keeps the user's text unchanged, and only a message is
        ' shown.
        If Not Q Then   'no error
            If sender Is tbFind Then
                tbFind.Text = Temp
            Else
                tbReplace.Text = Temp
            End If
        End If

        EnableControls()
    End Sub

    Private Sub btnFind_ReplaceFP_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnReplace.Click, btnFindAll.Click, btnFind.Click, btnFindNext.Click
        Dim Find As String
        Dim FindField As Integer
        Dim FindNumeric As Boolean
        Dim FindValue As Integer
        Dim str As String()
        Dim bNewValue As Boolean        'Field value meets criteria
        Dim bMatch As Boolean           'fp found matching criteria(s)
        Dim iListItem As New List(Of Integer)
        Dim sErrMsgList As New List(Of String)
        Dim i As Integer
        Dim index As Integer
        Dim iFPListItem As Integer
        Dim FPListItem As ListFP.FPListItem
        Dim Leg As ListFP.FPListItem.Leg
        Dim MaxFieldIndex As Integer
        Dim FieldIndex As Integer
        Dim FieldValue As Integer
        Dim TargetField As String
        Dim NewText As String = ""

        bMatch = True

        FindField = DirectCast(cbField.SelectedItem, FindInFP).Field
        FindNumeric = DirectCast(cbField.SelectedItem, FindInFP).Numeric

        ' Confirmation is asked only when replacing across more than one selected plan; Cancel
        ' ends the whole operation before anything changes.
        If sender Is btnReplace Then
            If FPEditor.frmFPEditor.lbFP.SelectedIndices.Count > 1 Then
                TargetField = cbField.SelectedItem.ToString
                If tbFind.Text = "" And cbField.SelectedIndex = -1 Then
                    NewText = "empty " + TargetField + " fields are to be filled with " & tbReplace.Text
                Else
                    NewText = "all flight plan " + TargetField + " fields "

                    If rbEQ.Checked Then
                        NewText = NewText + "containing"
                    Else
                        If rbLT.Checked Or rbLE.Checked Then
                            NewText = NewText + "less than"
                        Else
                            NewText = NewText + "greater than"
                        End If
                        If rbLE.Checked Or rbGE.Checked Then
                            NewText = NewText + " or equal to"
                        End If
                    End If

                    NewText = NewText + " """ + tbFind.Text + """ are to be "

                    If tbReplace.Text <> "" Then
                        NewText = NewText + "replaced with """ + tbReplace.Text + """"
                    Else
                        NewText = NewText + "cleared"
                    End If
                End If  'tbFind.text = "" and cbField.SelectedIndex = -1

                If NewText <> "" Then
                    If MsgBox("Please confirm " + NewText + ". (The changes cannot be undone.)", _
                        MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then  'Quit current
                        Exit Sub
                    End If
                End If
            End If  'count > 1
        End If

        ' The search text is turned into an integer for numeric comparison. The "AC#" prefix added
        ' on focus loss is removed first, and the weekly repeat is mapped to the same constant
        ' used for the stored fields below, so both sides compare equal.
        Find = tbFind.Text

        'translate value to integer
        If FindField = 0 Then           'aircraft model number
            Find = Find.Substring(3)    'delete leading AC#
        ElseIf FindField = 3 And Find.StartsWith("W") Then
            Find = "25"
        End If

        FindValue = Utilities.MakeInt(Find, "*")

        ' Replace looks only at the selected plans. Find and Find All scan from the first plan,
        ' and Find Next from the plan after the current selection.
        If sender Is btnReplace Then
            For i = 0 To FPEditor.frmFPEditor.lbFP.SelectedIndices.Count - 1
                iListItem.Add(FPEditor.frmFPEditor.lbFP.SelectedIndices(i))
            Next i
        Else
            If sender Is btnFindNext Then
                i = FPEditor.frmFPEditor.lbFP.SelectedIndex + 1
            Else
                i = 0
            End If

            For index = i To Common.listFP_Main.Count - 1
                iListItem.Add(index)
            Next index
            ' Clears the selection so that only the plans matched below end up selected.
            FPEditor.frmFPEditor.lbFP.SelectedIndex = -1
        End If

        For iFPListItem = 0 To iListItem.Count - 1
            index = iListItem.Item(iFPListItem)
            ' Each plan is turned into its file line and split on commas, so the chosen field can
            ' be reached by its column number.
            str = Split(File_Handling.FPListItemToFileLine(Common.listFP_Main(index), True, True), ",")
            MaxFieldIndex = str.GetUpperBound(0)

            'look for value being sought
            FieldIndex = 0
            bMatch = False
            ' Fields below 5 are checked once. Higher fields repeat every 6 columns, once per leg.
            ' With field 5 and an upper bound of 16, columns 5 and 11 are tested; at an offset of
            ' 12, 16 - 12 = 4 < 5 ends the loop.
            Do While MaxFieldIndex - FieldIndex >= FindField
                TargetField = str(FieldIndex + FindField) 'value of target field
                If FindField = 0 Then           'aircraft model number
                    TargetField = TargetField.Substring(3)  'delete leading AC#
                ElseIf FindField = 3 And Find.StartsWith("W") Then 'repeat week
                    TargetField = "25" 'used for finding & replacing in list
                End If

                ' Numeric fields compare parsed integers. Text equality ignores case, but the
                ' ordering tests use the default String.Compare, which is culture-sensitive and
                ' case-sensitive.
                If FindNumeric Then
                    FieldValue = Utilities.MakeInt(TargetField, "*")

                    bNewValue = (rbEQ.Checked AndAlso FieldValue = FindValue) OrElse _
                        (rbLT.Checked AndAlso FieldValue < FindValue) OrElse _
                        (rbLE.Checked AndAlso FieldValue <= FindValue) OrElse _
                        (rbGE.Checked AndAlso FieldValue >= FindValue) OrElse _
                        (rbGT.Checked AndAlso FieldValue > FindValue)
                Else    'char field
                    bNewValue = (rbEQ.Checked AndAlso TargetField.Equals(Find, StringComparison.OrdinalIgnoreCase)) OrElse _
                        (rbLT.Checked AndAlso String.Compare(TargetField, Find) < 0) OrElse _
                        (rbLE.Checked AndAlso String.Compare(TargetField, Find) <= 0) OrElse _
                        (rbGE.Checked AndAlso String.Compare(TargetField, Find) >= 0) OrElse _
                        (rbGT.Checked AndAlso String.Compare(TargetField, Find) > 0)
                End If

                If bNewValue Then
                    bMatch = True
                    ' The line is also changed during a plain search, but it is used again only
                    ' when replacing.
                    str(FieldIndex + FindField) = tbReplace.Text
                End If
                ' A search stops at the first matching leg, while Replace goes on to change every
                ' matching leg of the plan.
                If (bMatch AndAlso sender IsNot btnReplace) Or _
                    FindField < 5 Then
                    Exit Do
                End If

                FieldIndex += 6
            Loop

            ' Each matching plan is selected in the editor. Find and Find Next stop after the
            ' first one, and Find All selects them all.
            If bMatch Then
                FPEditor.frmFPEditor.lbFP.SetSelected(index, True)
                If sender Is btnReplace Then
                    FPListItem = New ListFP.FPListItem
                    ' The edited line is parsed into a new plan and validated. Only if both steps
                    ' succeed are the UTC offsets and IATA codes for each leg's destination filled
                    ' in from the airport list. The plan then replaces the original at the same
                    ' index.
                    If File_Handling.FPListItemFromFileLine(Join(str, ","), sErrMsgList, FPListItem, Common.listAC_Main, _
                        Common.listAP_Main) AndAlso _
                        Common.ValidateFP(FPListItem, Common.listAC_Main, Common.listAP_Main, _
                            Common.fTargetFSVer, iFPListItem + 1, sErrMsgList, Nothing, Nothing, True, True) Then
                        For FieldIndex = 0 To FPListItem.Legs.Count - 1
                            Leg = FPListItem.Legs.Item(FieldIndex)
                            If Leg.Dest_ICAO <> "" Then
                                listAirport.GetUTCOffset_ICAO(Leg.Dest_ICAO, _
                                    Leg.Dest_UTCOffset_Std, Leg.Dest_UTCOffset_Sum, Leg.Dest_HasUTCOffset)
                                Leg.Dest_IATA = listAirport.GetAirportIATA_ICAO(Leg.Dest_ICAO)
                            End If
                        Next FieldIndex
                        ListFP.PutFPItemInList(Common.listFP_Main, FPListItem, index, 0, True, True)
                    ElseIf Not FPListItem.Valid Then
                        sErrMsgList.Add("No replacement made")
                    End If
                ElseIf sender Is btnFind Or sender Is btnFindNext Then
                    Exit For
                End If
            End If
        Next iFPListItem

        If sender Is btnReplace Then
            If sErrMsgList.Count > 0 Then
                Common.OutputListMsg(sErrMsgList, "Errors Resulting from Replacement:", _
                    "Find/Replace Errors", Nothing, Nothing, "")
            End If

            ' After a replace, the editor is told that its list has changed so it can refresh.
            FPEditor.FPListChanged(1, True, -2)
            bMatch = False
        Else
            bMatch = True
        End If

        ' Beeps to signal that the operation has finished, then resets the buttons for the new
        ' selection.
        Beep()
        EnableControls()
    End Sub

End Class 'FPFindReplace
