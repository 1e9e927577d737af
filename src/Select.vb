''' <summary>
''' Supplies the sort orders and display text for an airport pick list (APList_Sel) and an aircraft
''' pick list (ACList_Sel). Each comparer is passed to a generic list sort: airports by ICAO code or
''' by location, aircraft by reference number or by title. Text keys are compared ordinally and
''' ignore case.
''' </summary>
Public Class Compare_Sel_ICAO
	Implements IComparer(Of APList_Sel)

	Function Compare(x As APList_Sel, y As APList_Sel) As Integer Implements System.Collections.Generic.IComparer(Of APList_Sel).Compare
		Return String.Compare(x.ICAO, y.ICAO, StringComparison.OrdinalIgnoreCase)
	End Function

End Class

''' <summary>
''' Each later key is compared only when all earlier keys tie, so airports group by country, then
''' region and city, and name breaks the last tie.
''' </summary>
Public Class Compare_Sel_Location
	Implements IComparer(Of APList_Sel)

	Function Compare(x As APList_Sel, y As APList_Sel) As Integer Implements System.Collections.Generic.IComparer(Of APList_Sel).Compare
		Dim nComp As Integer

		nComp = String.Compare(x.Country, y.Country, StringComparison.OrdinalIgnoreCase)
		If nComp = 0 Then
			nComp = String.Compare(x.Region, y.Region, StringComparison.OrdinalIgnoreCase)
			If nComp = 0 Then
				nComp = String.Compare(x.City, y.City, StringComparison.OrdinalIgnoreCase)
				If nComp = 0 Then
					nComp = String.Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase)
				End If
			End If
		End If
		Return nComp
	End Function
End Class

Public Class Compare_Sel_RefNo
	Implements IComparer(Of ACList_Sel)

	Function Compare(x As ACList_Sel, y As ACList_Sel) As Integer Implements System.Collections.Generic.IComparer(Of ACList_Sel).Compare
		' Comparing rather than subtracting keeps the result at -1, 0 or 1 with no integer
		' overflow.
		If (x.RefNo < y.RefNo) Then
			Compare = -1

		ElseIf (x.RefNo = y.RefNo) Then
			Compare = 0

		Else
			Compare = 1
		End If

	End Function

End Class

Public Class Compare_Sel_Title
	Implements IComparer(Of ACList_Sel)

	Function Compare(x As ACList_Sel, y As ACList_Sel) As Integer Implements System.Collections.Generic.IComparer(Of ACList_Sel).Compare
		Return String.Compare(x.Title, y.Title, StringComparison.OrdinalIgnoreCase)
	End Function

End Class

Public Class APList_Sel
    Public ICAO As String = ""
    Public IATA As String = ""
    Public Name As String = ""
    Public City As String = ""
    Public Region As String = ""
    Public Country As String = ""
    Public Selected As Boolean = False

    Public Overrides Function ToString() As String

        ' With bUseIATA set, a missing IATA code falls back to the ICAO code marked with an
        ' asterisk; the city, when present, follows in brackets, e.g. "EGLL (London)".
        If bUseIATA Then
            If IATA <> "" Then ToString = IATA Else ToString = "*" & ICAO
        Else
            ToString = ICAO
        End If
        If City <> "" Then ToString += " (" & City & ")"
    End Function
End Class

Public Class ACList_Sel
    Public RefNo As Integer = 0
    Public Title As String = ""
    Public Cruise As Integer = 0
    Public Selected As Boolean = False

    Public Overrides Function ToString() As String
        If Subset.rbOrderBy_1.Checked Then
            Dim sRefNo As String = RefNo.ToString
            Dim nLen As Integer = sRefNo.Length
            Dim nSpace As Integer = nHighestACRefNo.ToString.Length - nLen

            ' Pads two spaces per digit short of nHighestACRefNo: with 1234 as highest and RefNo
            ' 7, nSpace is 3, the width is 7, and six spaces precede the 7.
            If nSpace > 0 Then sRefNo = sRefNo.PadLeft(nSpace + nSpace + nLen, " "c)
            Return sRefNo & " - " & Title & " (" & Cruise.ToString & " kts)"
        Else
            Return Title & " (AC#" & RefNo.ToString & " - " & Cruise.ToString & " kts)"
        End If
    End Function
End Class
