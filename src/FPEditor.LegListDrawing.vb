' Owner-draws each row of the legs list box and provides helpers that act on its selection. The
' draw handler takes the leg at the row's index in listLG_DpyCtrl and paints text at fixed x
' offsets: row number, departure time, destination code, arrival time, FN with TNG mark, altitude
' with UseFN mark, seven day-of-week marks and a file reference. The repeat length from
' GetRepeatFromChk, together with rbWeek and bConsolidate, controls how times and day marks are
' shown. Deletion removes legs from listLG_Main by using lbLegs's current selection.
Option Explicit On


Partial Public Class FPEditor
    Inherits System.Windows.Forms.Form

    'FOR THE DISPLAY

    Private Sub OnDrawItem_Legs(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles lbLegs.DrawItem

        Dim s As String
        Dim tColor As Brush = Nothing
        Dim dowBits(6) As Boolean 'Sun to Sat 
		Dim LG As ListLG.LGListItem
        Dim x, y As Integer
        Dim t As Integer
        Dim xPos As Integer = 0
        Dim rptDuration As Integer
		Dim bWeek As Boolean

		' Skips rows outside the display list, including the index of -1 that a list box passes
		' when it has no items.
		If e.Index < 0 Or e.Index >= listLG_DpyCtrl.Count Then Exit Sub

        x = e.Bounds.X
        y = e.Bounds.Y

        e.DrawBackground() 'Draw the background Of the ListBox control For Each item.

        'Determine the color of the brush to draw Each item based On If the item is selected.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            tColor = System.Drawing.Brushes.White
        Else
            tColor = System.Drawing.Brushes.Black 'Change the color of the text
        End If

        rptDuration = GetRepeatFromChk()
        ' A non-positive repeat falls back to 1440. The weekly test below compares against seven
        ' times this value.
        If rptDuration <= 0 Then rptDuration = 1440

        bWeek = rbWeek.Checked AndAlso Not bConsolidate
        LG = listLG_DpyCtrl.Item(e.Index)

        s = (e.Index + 1).ToString
		t = 2 - s.Length
		If t < 0 Then t = 0
		' Pads short numbers so labels line up: index 0 gives "  (1)  ", index 9 gives "(10)  ",
		' and three digits get no padding.
		s = "".PadLeft(t + t, " ") & "(" & s & ")  "  '(1)   (2)   (3)  ... (0010)

        If LG.Dest_ICAO = "" Then
            e.Graphics.DrawString(s, e.Font, tColor, x, y)
        Else
            e.Graphics.DrawString(s & FormatTime(LG.DepTime, 0, LG.Orig_UTCOffset_Std, LG.Orig_UTCOffset_Sum, rptDuration, bWeek, 0, 0), e.Font, tColor, x, y)
            If bUseIATA Then
                s = LG.Dest_IATA
                ' If the leg has no IATA code, the ICAO code is shown with a leading "*".
                If s = "" Then s = "*" & LG.Dest_ICAO
            Else
                s = LG.Dest_ICAO
            End If
            e.Graphics.DrawString(s, e.Font, tColor, x + 70, y)

            ' Arrival time comes from DepTime plus Duration in destination offsets, with the
            ' origin offsets also passed. Its week flag is always False.
            e.Graphics.DrawString(FormatTime(LG.DepTime, LG.Duration, LG.Dest_UTCOffset_Std, LG.Dest_UTCOffset_Sum, rptDuration, False, LG.Orig_UTCOffset_Std, LG.Orig_UTCOffset_Sum), e.Font, tColor, x + 115, y)

		    If LG.FN <> 0 Then
			    s = LG.FN.ToString
		    Else
			    s = ""
		    End If
            s = s.PadLeft(10 - s.Length, " ")
		    If LG.TNG Then s = s & "      x"  'TNG marker

		    e.Graphics.DrawString(s, e.Font, tColor, x + 155, y) 'FN, TNG

            s = (LG.Alt).ToString
            s = s.PadLeft(8 - s.Length, " ")
            If LG.UseFN > 0 Then s = s & "      x"  'Use FN marker

            e.Graphics.DrawString(s, e.Font, tColor, x + 220, y) 'Altitude, Use FN

            ' A weekly repeat marks each day where Index_DOW is set (>= 0), shifted by the origin
            ' offsets. Any other repeat marks all seven days or none, following CheckDOW.
            If rptDuration = 7 * 1440 Then
                For t = 0 To 6
                    dowBits(t) = (LG.Index_DOW(t) >= 0)
                Next
                dowBits = AdjustForTimeZone_DOW(LG.DepTime, False, LG.Orig_UTCOffset_Std, LG.Orig_UTCOffset_Sum, dowBits)
            Else
                For t = 0 To 6
                    dowBits(t) = LG.CheckDOW
                Next
            End If

		    xPos = 287

            For t = 0 To 6 'Draw LG DOW marker(s)
                If dowBits(t) Then e.Graphics.DrawString("#", e.Font, tColor, x + xPos, y) 'Draw '#' in designated column
                ' Day columns fall at 287, 307 … 407, which leaves xPos at 427 for the file
                ' reference. A row with no destination keeps xPos at 0.
                xPos += 20
            Next
        End If

        If LG.FileRef > 0 And Not bConsolidate Then
            s = LG.FileRef.ToString
            t = 2 - s.Length
            If t < 0 Then t = 0
            s = "".PadLeft(t + t, " ") & "(" & s & ")  "  '(1)   (2)   (3)  ... (0010)
            e.Graphics.DrawString(s, e.Font, tColor, x + xPos, y)
        End If
	End Sub


    Friend Sub DeleteLGListItem_Selected()

        ' Keeps deleting the first selected row, so the loop ends only if each deletion shrinks
        ' SelectedIndices.
        Do While lbLegs.SelectedIndices.Count > 0
            DeleteLGListItem_Index(listLG_Main, lbLegs.SelectedIndices.Item(0), False)
        Loop

    End Sub

    Private Function CheckMultiLGListItemsSelected(ByVal bErrMsg As Boolean) As Integer

		If lbLegs.SelectedIndices.Count > 1 Then
			If bErrMsg Then MsgBox("Multiple legs selected. Please select only one.")
			Return -1
		End If

        ' Returns -1 both when several rows are selected and when none are.
        Return lbLegs.SelectedIndex

    End Function

End Class
