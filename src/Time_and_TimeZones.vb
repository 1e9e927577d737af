''' <summary>
''' Converts schedule times between text, minute counts and time zones, and tracks the weekdays a
''' repeating leg runs on. Times are minutes from the start of a cycle set by nRepeat (1440 daily,
''' 10080 weekly), with -2500 marking an invalid time. TimeValue parses text into minutes, and
''' FormatTime turns minutes back into text. Both FormatTime and the weekday helpers shift through
''' AdjustForTimeZone_Time, whose offset depends on the shared flags bUseLocalTime and
''' bUseSummerTime. The lookup helpers supply per-airport offsets from the airport list.
''' </summary>
Module Time_and_TimeZones
#Region "DOW Functions"
	''' <summary>
	''' For cycles over a day, gives the minute offset of the first flagged weekday, e.g. only index
	''' 2 set gives 2880; no flag lets the search end at 7, giving 10080.
	''' </summary>
	Friend Function MinsFromDOW(ByRef bDOW() As Boolean, ByVal nRepeat As Integer) As Integer
		Dim nCnt As Integer = 0
		If nRepeat > (1440) Then
			Do
				If bDOW(nCnt) Then Exit Do
				nCnt += 1
			Loop Until (nCnt > 6)
		Else
			nCnt = 0
		End If

		MinsFromDOW = nCnt * 1440

	End Function

	Friend Sub LegDOWFromTimeValue(ByVal nTime As Integer, ByVal nRepeat As Integer, ByRef DOW() As Boolean)
		Dim nStartDow As Integer
		' A daily leg runs every day, a weekly leg only on the day its time falls in (3000 is day
		' 2), and any other cycle clears all days.
		If nRepeat = 7 * 1440 Then nStartDow = nTime \ 1440
		For Ndx As Integer = 0 To 6
			DOW(Ndx) = (nRepeat = 1440) Or (nRepeat = 7 * 1440 And Ndx = nStartDow)
		Next
	End Sub

	Friend Function CombineLegDOW(ByRef dow() As Boolean, ByRef dow_() As Boolean, ByRef fpindex() As Integer, ByRef fpindex_() As Integer) As Boolean
		' Only the first day flagged in dow_ is merged: it fails if dow already has that day,
		' otherwise sets it and copies its fpindex entry; no flag in dow_ gives False.
		For Ndx As Integer = 0 To 6
			If dow_(Ndx) Then
				If dow(Ndx) Then Return False Else dow(Ndx) = True
				fpindex(Ndx) = fpindex_(Ndx)
				Return True
			End If
		Next
		Return False
	End Function

	Friend Function AdjustForTimeZone_DOW(ByVal nTime As Integer, ByVal bToUTC As Boolean, ByVal nUTCOffset_Std As Integer, ByVal nUTCOffset_Sum As Integer, ByRef legdow() As Boolean) As Boolean()
		Dim dowAdjusted(6) As Boolean
		Dim nNewTime As Integer = AdjustForTimeZone_Time(nTime, bToUTC, nUTCOffset_Std, nUTCOffset_Sum)
		' Integer division truncates toward zero, so a negative time is pushed back a further day:
		' -60 becomes -1500, and -1500 \ 1440 is -1.
		If nNewTime < 0 Then nNewTime -= (24 * 60)
		Dim nDayMoveCurr As Integer = (nNewTime \ 1440) - (nTime \ 1440)

		For Ndx As Integer = 0 To 6
			' Rotates flags by the day shift: 23:00 on day 0 plus 120 minutes is 1500, shift 1, so
			' flag 0 moves to index 1.
			dowAdjusted(Ndx) = legdow((Ndx - nDayMoveCurr + 7) Mod 7)
		Next
		Return dowAdjusted
	End Function

	Friend Function FormatDOW(ByVal nTimeMin As Integer, ByVal nUTCOffset_Std As Integer, ByVal nUTCOffset_Sum As Integer, ByRef dow() As Boolean, ByVal nRepeat As Integer) As String
		Dim dowAdjusted(6) As Boolean : Dim sDow As String = ""
		If bUseLocalTime Then
			dowAdjusted = AdjustForTimeZone_DOW(nTimeMin, False, nUTCOffset_Std, nUTCOffset_Sum, dow)
		Else
			dowAdjusted = dow
		End If
		For Ndx As Integer = 0 To 6
			If dowAdjusted(Ndx) Then
				sDow += vbTab & "x"
			Else
				sDow += vbTab
			End If
		Next

		Return sDow
	End Function

#End Region

#Region "Time Conversion"
	Friend Function GetDayPrefix(ByVal sTime As String) As Integer
		Dim nDayLen As Integer = sTime.IndexOf("/")
		' Reads only the character before the slash, so "3/12:30" gives 3; no slash, or one at the
		' start, gives -1.
		If nDayLen >= 1 Then Return Val(sTime.Chars(nDayLen - 1))
		Return -1
	End Function

	Friend Function TimeValue(ByVal sTime As String, ByVal nRepeat As Integer) As Integer
		Dim nLen As Integer, nIndex As Integer
		Dim nResponse(2) As Integer, nVal As Integer, nTime As Integer, nDay As Integer
		nDay = GetDayPrefix(sTime)
		If (nDay > 6) Then Return -2500  'Invalid DAY
		If nDay >= 0 Then sTime = (sTime & " ").Substring(sTime.IndexOf("/") + 1).Trim

		'Format must be HH:MM or HH:MM:SS 
		If sTime.Length < 5 Then Return -2500
		If sTime.IndexOf(":") <> 2 Then Return -2500  '2 DIGITS HOURS

		nLen = 0
		For nIndex = 0 To 2
			' Val stops at the first non-numeric character, so each pass reads one field; nLen
			' ends at the start of the last field.
			nResponse(nIndex) = CInt(Val(sTime.Substring(nLen)))    'CONVERT TO NUMBER UP TO FIRST ":"
			nVal = sTime.Substring(nLen).IndexOf(":")
			If nVal = -1 Then Exit For  'NO MORE DELIMITERS - time given as HH:MM:SS or HH:MM 
			nLen += nVal + 1   'BUMP POINTER TO NEXT VALUE
		Next

		' nIndex stops at 1 for HH:MM and 2 for HH:MM:SS; a third colon lets the loop run out to
		' 3.
		If nIndex > 2 Then Return -2500  'Must not be more than 2 delimiters HH:MM:SS

		If nIndex = 2 Then      'IF SECONDS ENTERED CHECK IF OVER 30 SECONDS
			' Over 30 seconds rounds up a minute, carrying into the hour; hour 24 wraps to 0, and
			' only a day-prefixed time advances its day, 6 wrapping to 0.
			If nResponse(2) > 30 Then
				nResponse(1) += 1
				If nResponse(1) > 59 Then
					nResponse(1) = 0
					nResponse(0) += 1
					If nResponse(0) = 24 Then nResponse(0) = 0 : If nDay >= 0 Then nDay += 1 : If nDay = 7 Then nDay = 0
				End If
			End If
		End If

		nTime = CInt(nResponse(0) * 60 + nResponse(1))
		If nDay >= 0 Then
			nTime += 1440 * nDay
		Else            'CHECK IF NEXT DAY NOTATION USED                
			' Steps past the last field's two digits to where a +n or -n day suffix sits:
			' "23:30+1" on a daily cycle gives 1410 + 1440 = 2850.
			nLen += 2               ' /# or +/-#                
			nVal = "+-".IndexOf((sTime & " ").Chars(nLen))
			If nVal >= 0 Then
				If nRepeat = (10080) Then nRepeat = 1440
				If nVal = 1 Then nTime -= Val(sTime.Chars(nLen + 1)) * nRepeat Else nTime += Val(sTime.Chars(nLen + 1)) * nRepeat
			End If
		End If

		Return nTime
	End Function

	Public Function FormatTime(ByVal nTimeMin As Integer, ByVal nAdjust As Integer, ByVal nUTCOffset_Std As Integer, ByVal nUTCOffset_Sum As Integer, ByVal nRepeat As Integer, ByVal bShowDay As Boolean, ByVal nRefOffset_Std As Integer, ByVal nRefOffset_Sum As Integer) As String
		Dim nTimeDay As Integer
		Dim nDayAdj As Integer : Dim nDayadjDsp As Integer 'DAY SHIFT AMOUNT
		Dim nNewRepeat As Integer, nTimeDisp As Integer : Dim sTimeDay As String
		Dim sTimeAdj As String

		If nTimeMin = (-2500) Then Return ""
		' The shown time includes nAdjust and the airport offsets; the reference time omits
		' nAdjust and uses the reference offsets, and their whole-day difference becomes a +n or
		' -n suffix.
		nTimeDisp = AdjustForTimeZone_Time(nTimeMin + nAdjust, False, nUTCOffset_Std, nUTCOffset_Sum)

		If nRepeat <= 1440 Then nNewRepeat = nRepeat Else nNewRepeat = 1440
		nDayAdj = AdjustForTimeZone_Time(nTimeMin, False, nRefOffset_Std, nRefOffset_Sum)
		' With no zone offset in effect on a daily cycle, time 1380 with adjust 120 gives day 1
		' against day 0, so "01:00+1" results.
		If nAdjust <> 0 AndAlso nNewRepeat > 0 Then nDayAdj = AdjustForTimeZone_Time(nTimeMin, False, nRefOffset_Std, nRefOffset_Sum) : nDayadjDsp = (nTimeDisp \ nNewRepeat) - (nDayAdj \ nNewRepeat) Else nDayadjDsp = 0

		nTimeDisp = NormalizeTime(nTimeDisp, nRepeat)
		If bShowDay AndAlso nNewRepeat > 0 Then nTimeDay = nTimeDisp \ nNewRepeat : sTimeDay = nTimeDay.ToString & "/" Else sTimeDay = ""
		If nDayadjDsp Then
			sTimeAdj = nDayadjDsp.ToString("0") : If nDayadjDsp > 0 Then sTimeAdj = "+" & sTimeAdj
		Else
			sTimeAdj = ""
		End If
		If nNewRepeat > 0 Then nTimeDisp = nTimeDisp Mod nNewRepeat
		Return sTimeDay & (nTimeDisp \ 60).ToString("00") & ":" & (nTimeDisp Mod 60).ToString("00") & sTimeAdj
	End Function

	Friend Function CheckTime2Later(ByVal nTime1 As Integer, ByVal nTime2 As Integer, ByVal nRepeat As Integer, ByVal bTNG As Boolean, ByVal bCheckMin As Boolean) As Boolean
		If bCheckMin Then
			If bTNG Then nTime1 += 1 Else nTime1 += nSit_Minimum
		End If

		If nTime1 >= nRepeat And nTime2 < nRepeat Then nTime1 = nTime1 Mod nRepeat

		If nRepeat = 10080 Then nRepeat = 1440

		' With bCheckMin the first time first gains one minute (bTNG) or nSit_Minimum. The second
		' time is earlier only if within half a day before the first: daily, 500 against 600 is
		' False, 100 against 1300 is True.
		If (nTime2 < nTime1) AndAlso (nTime2 + nRepeat \ 2) >= nTime1 Then Return False
		Return True
	End Function

	Friend Function NormalizeTime(ByVal nTimeMin As Integer, ByVal nRepeat As Integer) As Integer
		'NORMALIZE nTIMEMIN TO BE NON-NEGATIVE.  It is expected to be -1440 < nTIMEMIN < 1440 i.e. MODIFIED FOR TIMEZONE
		If nRepeat > 0 Then
			'NEGATIVE TIME - CORRECT TO - ONE DAY
			While nTimeMin < 0 : nTimeMin += nRepeat : End While
			' VB Mod keeps a negative dividend's sign, so whole cycles are added first: -60 on a
			' daily cycle becomes 1380.
			Return nTimeMin Mod nRepeat
		Else
			Return nTimeMin
		End If
	End Function

	Friend Function TimeZoneKnown_Index(ByRef listAP As List(Of listAP.APListItem), ByVal nIndex As Integer) As Boolean
		Dim aprec As listAP.APListItem = GetAPListItem_Index(listAP, nIndex)
		Return aprec IsNot Nothing AndAlso aprec.HasUTCOffset
	End Function
	Friend Function TimeZoneKnown_Des(ByRef listAP As List(Of listAP.APListItem), ByVal sAP As String) As Boolean
		Return TimeZoneKnown_Index(listAP, GetAPListIndex_Des(listAP, sAP))
	End Function
	Friend Function TimeZoneKnown_ICAO(ByRef listAP As List(Of listAP.APListItem), ByVal sAP As String) As Boolean
		Return TimeZoneKnown_Index(listAP, GetAPListIndex_ICAO(listAP, sAP))
	End Function

	Friend Function GetUTCOffsets_Index(ByRef listAP As List(Of listAP.APListItem), ByVal nIndex As Integer, ByRef bHasUTCOffsets As Boolean, ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean
		Dim aprec As New listAP.APListItem
		aprec = GetAPListItem_Index(listAP, nIndex)
		' Offsets return through the ByRef arguments, zeroed when no airport is found; the result
		' says whether the airport exists, bHasUTCOffsets whether its offsets are set.
		If aprec IsNot Nothing Then
			bHasUTCOffsets = aprec.HasUTCOffset
			nUTCOffset_Std = aprec.UTCOffset_Std
			nUTCOffset_Sum = aprec.UTCOffset_Sum
		Else
			bHasUTCOffsets = False : nUTCOffset_Std = 0 : nUTCOffset_Sum = 0
		End If
		Return Not (aprec Is Nothing)
	End Function
	Friend Function GetUTCOffsets_ICAO(ByRef listAP As List(Of listAP.APListItem), ByVal sICAO As String, ByRef bHasUTCOffsets As Boolean, ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean
		Return GetUTCOffsets_Index(listAP, GetAPListIndex_ICAO(listAP, sICAO), bHasUTCOffsets, nUTCOffset_Std, nUTCOffset_Sum)
	End Function
	Friend Function GetUTCOffsets_Des(ByRef listAP As List(Of listAP.APListItem), ByVal sDes As String, ByRef bHasUTCOffsets As Boolean, ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean
		Return GetUTCOffsets_Index(listAP, GetAPListIndex_Des(listAP, sDes), bHasUTCOffsets, nUTCOffset_Std, nUTCOffset_Sum)
	End Function

	Friend Function AdjustForTimeZone_Time(ByVal nTimeMin As Integer, ByVal bToUTC As Boolean, ByVal nUTCOffset_Std As Integer, ByVal nUTCOffset_Sum As Integer) As Integer
		If nTimeMin = (-2500) Then Return nTimeMin
		'TIMEZONE OFFSET USED TO CONVERT TIME TO FROM/TO UTC
		Dim nZoneOffset As Integer  'MINUTES TO ADD TO TIME ZONE
		If bUseLocalTime Then
			If bUseSummerTime Then nZoneOffset = nUTCOffset_Sum Else nZoneOffset = nUTCOffset_Std
		Else
			nZoneOffset = nTimeZoneOffset
		End If

		' To UTC subtracts the offset, from UTC adds it: 600 with +60 gives 660. The result is not
		' wrapped into one day.
		If bToUTC Then nTimeMin = nTimeMin - nZoneOffset Else nTimeMin = nTimeMin + nZoneOffset
		Return nTimeMin
	End Function
#End Region

	''' <summary>
	''' Walks sorted rows of Country|Region|City|Std|DST, narrowing the key from country to region
	''' to city; each row the key prefixes updates both offsets, so the deepest match wins. Returns
	''' where the walk stopped, -1 for an empty list.
	''' </summary>
	Friend Function GetLocalTimeOffsets(ByVal sCountry As String, ByVal sRegion As String, ByVal sCity As String, ByRef sStdTime As String, ByRef sDSTTime As String) As Integer
		'Retrieve the Local Time offset from the array
		'Timezone db is sorted in alphabetical order

		Dim Upper As Integer, Count As Integer
		Dim sOffsets As String = "", sTimezone As String

		Count = 0 : Upper = listUTCOffsets.Count - 1
		Dim sTZCode() As String : Dim sThisCode As String = ""
		Dim bByPass As Boolean = False
		sStdTime = "" : sDSTTime = ""

		'Timezone.dat should be pre-sorted in ascending alphabetical order:
		'  Country, Region (US States by abbreviation, Others Spelled Out), City
		'  Does dual entries, without region for USA and Canada (Short form)
		'  If a country is not listed, after a country and will find the first occurence (Short Form)
		'  If Region only listed, will find first entry with the region (Long form)

		sCountry &= "|" : sRegion &= "|" : sCity &= "|"

		' The appended | makes prefix tests match whole fields, so "US|" never matches "USA|".
		sTimezone = sCountry

		While Count < (Upper)
			If (bByPass) Then Count += 1 : sOffsets = listUTCOffsets(Count) : bByPass = False
			If String.Compare(sOffsets, sTimezone, StringComparison.OrdinalIgnoreCase) > 0 Then
				sTZCode = Split(sOffsets, "|", -1)
				If (sTZCode.GetUpperBound(0) <> 4) Then MsgBox("""Timezone.dat"" appears to be corrupt at " & Count) : Exit While
				If (sOffsets.StartsWith(sTimezone, StringComparison.OrdinalIgnoreCase)) Then
					sStdTime = sTZCode(3) : sDSTTime = sTZCode(3) : If sTZCode(4) <> "" Then sDSTTime = sTZCode(4)
					If sTimezone.Equals(sCountry, StringComparison.OrdinalIgnoreCase) Then
						' A row with region - is a short form without region, so the key tries
						' country, -, city next; otherwise region, then city, is added, and a full
						' match ends the search.
						If sOffsets.StartsWith(sCountry & "-|", StringComparison.OrdinalIgnoreCase) Then sTimezone &= "-|" & sCity Else sTimezone &= sRegion
					ElseIf sTimezone.Equals(sCountry & sRegion, StringComparison.OrdinalIgnoreCase) Then
						sTimezone &= sCity
					Else
						Exit While
					End If
				ElseIf (sTimezone.Equals((sCountry & "-|" & sCity), StringComparison.OrdinalIgnoreCase) AndAlso sRegion <> "-") Then
					If sRegion = "-|" Then Exit While Else sTimezone = sCountry & sRegion
				Else
					' A row past the wanted country or region ends the search, one before it is
					' skipped; a row past the wanted city retries with the full key once, then
					' stops.
					If String.Compare(sTZCode(0), sCountry, StringComparison.OrdinalIgnoreCase) > 0 Then
						Exit While
					ElseIf String.Compare(sTZCode(0) & "|", sCountry, StringComparison.OrdinalIgnoreCase) < 0 Then
						bByPass = True
					ElseIf String.Compare(sTZCode(1) & "|", sRegion, StringComparison.OrdinalIgnoreCase) > 0 Then
						Exit While
					ElseIf String.Compare(sTZCode(1) & "|", sRegion, StringComparison.OrdinalIgnoreCase) < 0 Then
						bByPass = True
					ElseIf (String.Compare(sTZCode(2) & "|", sCity, StringComparison.OrdinalIgnoreCase)) > 0 Then
						sThisCode = sCountry & sRegion & sCity
						If sTimezone.Equals(sThisCode, StringComparison.OrdinalIgnoreCase) Then Exit While Else sTimezone = sThisCode
					Else
						bByPass = True
					End If
				End If
			Else
				bByPass = True
			End If
		End While

		If Count >= listUTCOffsets.Count Then Count = -1
		Return Count
	End Function

	''' <summary>
	''' ToString returns Description, so the object shows as its label wherever it is turned into
	''' text.
	''' </summary>
	Public Class TimeZone
		Public Offset As Integer
		Public Description As String

		Public Sub New(ByVal nOffset As Integer, ByVal sDescription As String)
			Offset = nOffset
			Description = sDescription
		End Sub

		Public Overrides Function ToString() As String
			Return Description
		End Function
	End Class
End Module
