Option Strict On
Option Explicit On
Option Compare Binary

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO

''' <summary>
''' Holds the airport records of AirportList.dat and the sorted code indices over them. A record is
''' one "|"-separated line of 11 fields: 2 city, 3 name, 4 latitude, 5 longitude, 6 elevation, 7 and
''' 8 the FS9 and FSX flags, 9 ICAO, 10 IATA. Fields 0 to 2 are passed to GetLocalTimeOffsets.
''' </summary>
Module listAirport

    Const MODULE_ID As String = "listAirport."

#Region "   Airport Indices"

    '---------------------------------------------------------------------------------------
    ' Procedure : GetAirportIndex_ICAO
    ' Purpose   : Search for an airport in listICAOIndex.  This will be MUCH MUCH faster than a
    '             simple search of listAirportList.
    '             Note: because OziExplorer .wpt files incorrectly (in my opinion) put the
    '             IATA code in the field meant for the ICAO (is this why we have wars?),
    '             it is theoretically possible to find a false match using sICAO.  I 
    '             checked the 70,000 airports in Airport list - a maximum of 3 occurrences
    '             of any 3-letter string was found.  With 4-letter strings, a maximum of 2 
    '             occurrences were found.  Hence, there should never be
    '             a problem with multiple matches given that the first entry from listICAO_ will 
    '             be used.  FP does not recommend the use of IATA codes in OziExplorer
    '             .wpt files.  See the FP Help doc for more.
    '             The real departure and destination airport is shown on the flight plan.
    ' Arguments : sICAO    The 4-letter (or 3-letter in the "virtual world") string to search for
    ' Returns   : The index into listAirportList of the airport.
    '               -1 if not found.
    ' Created   : Yikes - a long time ago!
    ' Modified  : 02-Nov-11
    '---------------------------------------------------------------------------------------
    '
    Friend Function GetAirportIndex_ICAO(sICAO As String) As Integer

        ' Always use only the code portion of the passed arg - e.g., KLAX instead of KLAX San Diego...
        sICAO = listAP.ExtractAPDes(sICAO)
        ' Codes shorter than 3 characters, including an empty one, return -1 without a search.
        If sICAO.Length >= 3 Then
            ' Index entries always carry a position after the comma, so "KLAX," never matches
            ' exactly and BinarySearch returns the complement of the insertion point. Negating and
            ' subtracting 1 recovers it, e.g. -6 becomes 5. The entry there is the first one
            ' sorting after the key, which is "KLAX,<n>" if the code exists. This needs
            ' listICAOIndex sorted with the same AsciiCompare.
            Dim n As Integer = listICAOIndex.BinarySearch(sICAO & ",", New AIFP2.Utilities.AsciiCompare()) * -1 - 1
            ' An insertion point equal to Count means the code sorts after every entry.
            If n < listICAOIndex.Count Then
                Dim sx As String = listICAOIndex(n)
                ' The entry found may belong to another code, so only a prefix match of code plus
                ' comma counts.
                If sx.StartsWith(sICAO & ",", StringComparison.OrdinalIgnoreCase) Then
                    ' Takes the text after the first comma, e.g. "KLAX,1234" gives "1234". The
                    ' appended space and comma keep Substring in range when an entry has no comma.
                    n = Utilities.MakeInt((sx & " ").Substring((sx & ",").IndexOf(",") + 1), "")
                    ' Rejects a position outside listAirportList, e.g. when the list changed after
                    ' the indices were built.
                    If n >= 0 AndAlso n < listAirportList.Count Then Return n
                End If
            End If
        End If
        Return -1
    End Function

    Friend Function GetAirportIndex_IATA(sIATA As String) As Integer

        sIATA = listAP.ExtractAPDes(sIATA)
        ' IATA codes must be exactly 3 characters; anything else returns -1.
        If sIATA.Length = 3 Then
            ' Same complement arithmetic as the ICAO search, but against listIATAIndex, which must
            ' be sorted with AsciiCompare.
            Dim n As Integer = listIATAIndex.BinarySearch(sIATA & ",", New AIFP2.Utilities.AsciiCompare()) * -1 - 1
            If n < listIATAIndex.Count Then
                Dim sx As String = listIATAIndex(n)
                If sx.StartsWith(sIATA & ",", StringComparison.OrdinalIgnoreCase) Then
                    n = Utilities.MakeInt((sx & " ").Substring((sx & ",").IndexOf(",") + 1), "")
                    If n >= 0 AndAlso n < listAirportList.Count Then Return n
                End If
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Get the index of an airport by description (IATA or ICAO depending on stngs.bUseIATA)
    ''' </summary>
    ''' <param name="sDes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetAirportIndex_Des(sDes As String) As Integer

        ' In IATA mode a leading "*" marks the ICAO code of an airport that has no IATA code. Any
        ' other code is taken as IATA.
        If bUseIATA Then
            If sDes.StartsWith("*", StringComparison.OrdinalIgnoreCase) Then
                sDes = sDes.Substring(1)
            Else
                Return GetAirportIndex_IATA(sDes)
            End If
        End If
        Return GetAirportIndex_ICAO(sDes)

    End Function
#End Region

#Region "   Get Airports from AirportList.dat, or Temp list"

#Region "   Basic Accessors"

    Friend Function GetAirportICAO(sDes As String) As String

        ' Given an airport code or description, return the correct ICAO code.
        ' Validity of sDes is not tested.
        Dim ni As Integer = GetAirportIndex_Des(sDes)
        If ni <> -1 Then Return Split(listAirportList(ni), "|")(9)

        ' In IATA mode an unmatched code cannot be turned into an ICAO code.
        If bUseIATA Then ' Assume that the ICAO is unknown
            Return ""
        End If
        ' Assume ICAO input
        sDes = sDes.Substring(0, (sDes & " ").IndexOf(" ")).ToUpper
        Dim nLen As Integer = sDes.Length
        If nLen >= 3 AndAlso nLen <= 4 Then Return sDes Else Return ""

    End Function

    ''' <summary>
    ''' Given airport ICAO code, return the description for the airport db.dat (sICAO, sIATA if Use IATA)
    ''' </summary>
    ''' <param name="sICAO"></param>
    ''' <param name="fCity"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetAirportDes_ICAO(sICAO As String, fCity As Boolean) As String

        Dim ni As Integer = -1
        Dim sItem(), sCode As String
        sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper
        ' In IATA mode the result is the IATA code, or "*" plus the ICAO code when none is known.
        If bUseIATA And sICAO <> "" Then     '... then check is IATA defined?
            ni = GetAirportIndex_ICAO(sICAO)
            If ni <> -1 Then sCode = Split(listAirportList(ni), "|")(10)
            ' sCode is still Nothing when the lookup fails. VB's string = treats Nothing as "", so
            ' this fallback also covers unknown airports.
            If sCode = "" Then sCode = "*" & sICAO
        Else     ' ICAO for airport
            sCode = sICAO
        End If

        If fCity Then ' Add in the city name
            ' In ICAO mode no lookup has been done yet.
            If ni = -1 Then ni = GetAirportIndex_ICAO(sCode)
            If ni <> -1 Then
                sItem = Split(listAirportList(ni), "|")
                ' sItem(2) is the City
                sCode &= MakeAirportName(sItem(2), sItem(3))
            End If
        End If
        Return sCode

    End Function

    Friend Function GetAirportIATA_ICAO(sICAO As String) As String

        ' Given ICAO airport code, return the IATA code or "".
        Dim ni As Integer = -1
        Dim sCode As String = ""
        sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper
        ni = GetAirportIndex_ICAO(sICAO)
        If ni <> -1 Then sCode = Split(listAirportList(ni), "|")(10)
        Return sCode

    End Function
#End Region

#Region "   GetAirportData... Return airport data even if the airport is not in an existing list"

    Friend Function GetAirportData_Index(nIndex As Integer) As String()
        ' An index out of range gives the blank record rather than an exception.
        If nIndex >= 0 AndAlso nIndex < listAirportList.Count Then Return Split(listAirportList(nIndex), "|")
        Return EmptyAirport("")
    End Function


    Friend Function GetAirportData_ICAO(sICAO As String) As String()
        ' Given icao code, return data from database even if not found in listAP_
        Dim ni As Integer = GetAirportIndex_ICAO(sICAO)
        If ni <> -1 Then Return Split(listAirportList(ni), "|")
        Return EmptyAirport(sICAO)
    End Function

    Friend Function GetAirportData_Des(sDes As String) As String()

        ' Given airport code, return data from database even if not found in listAP_
        Dim ni As Integer = GetAirportIndex_Des(sDes)
        If ni <> -1 Then Return Split(listAirportList(ni), "|")

        ' In IATA mode an unmatched code without "*" is an IATA code, so it cannot become field 9
        ' of the blank record.
        If bUseIATA Then
            If sDes.StartsWith("*", StringComparison.OrdinalIgnoreCase) Then
                sDes = sDes.Substring(1)
            Else
                sDes = ""
            End If
        End If
        Return EmptyAirport(sDes)
    End Function

    Friend Function GetUTCOffset_ICAO(sICAO As String,
                                      ByRef nUTCOffset_Std As Integer,
                                      ByRef nUTCOffset_Sum As Integer,
                                      ByRef bHasUTCOffset As Boolean) As String()


        ' This uses the offsets from the airport data
        Dim sAPData(10) As String
        Dim sOffset_Std As String = "", sOffset_Sum As String = ""
        sAPData = GetAirportData_ICAO(sICAO)
        ' get the local time data (if present) for the FP
        GetLocalTimeOffsets(sAPData(0), sAPData(1), sAPData(2), sOffset_Std, sOffset_Sum)
        ' A missing standard offset means there is no local time data. A missing summer offset
        ' alone gives 0.
        bHasUTCOffset = (sOffset_Std <> "")
        ' Use UTC offset values to keep the actual std and sum times (for summer/winter times)
        If bHasUTCOffset Then
            ' Offsets arrive as hours and are kept as minutes, e.g. "5.5" becomes 330 and "-3.5"
            ' becomes -210.
            nUTCOffset_Std = MakeInt(Val(sOffset_Std) * 60, "")
            nUTCOffset_Sum = MakeInt(Val(sOffset_Sum) * 60, "")
        Else
            nUTCOffset_Std = 0
            nUTCOffset_Sum = 0
        End If
        Return sAPData

    End Function

    ''' <summary>
    ''' Always returns 11 fields. Fields 0 to 3 are "-", which tv_MakeNodeText reads as no data.
    ''' Fields 4 to 8 stay empty, so MakeAPListItemFromAirport leaves PositionKnown False.
    ''' </summary>
    Friend Function EmptyAirport(sICAO As String) As String()

        ' Creates an empty ap array data for the given ICAO
        Dim aplist(10) As String
        For i As Integer = 0 To 10 : aplist(i) = "" : Next
        If sICAO.StartsWith("*", StringComparison.OrdinalIgnoreCase) Then sICAO = sICAO.Substring(1)
        aplist(9) = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper
        aplist(0) = "-" : aplist(1) = "-" : aplist(2) = "-" : aplist(3) = "-"
        Return aplist
    End Function
#End Region

#End Region

#Region "   Update and Manage AirportList and temp list bu File list (airport.dta) data"

    ''' <summary>
    ''' Update airport position/elevation data ONLY with File list value  Previously entered data ONLY preserved.
    ''' </summary>
    ''' <param name="sAP_TTools"></param>
    ''' <param name="aplist"></param>
    ''' <remarks></remarks>
    Friend Sub UpdateAirportFromText(sAP_TTools As String, ByRef aplist() As String)

        'T-Tools single AP results:  "ICAO,LAT,LON,ELEVATION
        Dim sAP() As String = Split(sAP_TTools, ",")
        ' Exactly four comma fields are expected; any other line leaves aplist unchanged.
        If sAP.GetUpperBound(0) <> 3 Then
            Return
        End If
        aplist(4) = sAP(1).Replace(",", ".")
        aplist(5) = sAP(2).Replace(",", ".")
        ' Divides the elevation by 3.28, feet to metres, e.g. 1000 gives "304.9". The Replace
        ' keeps "." as the separator under cultures that format with ",".
        aplist(6) = Format(Val(sAP(3)) / 3.28, "#.0").Replace(",", ".")
        aplist(7) = "*" : aplist(8) = "*"

    End Sub

    Friend Sub AddToAirportList(ByRef sAP As String)

        ' Add an airport to listAirportList
        ' Just make sure the airport is not already in the list...
        Dim ni As Integer = listAirportList.BinarySearch(sAP, New Utilities.AsciiCompare())
        If ni < 0 AndAlso ni * -1 < listAirportList.Count AndAlso
            listAirportList.Item(ni * -1).Equals(sAP, StringComparison.OrdinalIgnoreCase) Then ni = ni * -1
        If ni < 0 Then ' Airport is not in listAPList... 
            ni = ni * -1 - 1
            ' Inserting at the insertion point keeps the list in the ASCII order that the binary
            ' searches rely on.
            If ni < listAirportList.Count Then ' assume we insert at ni to maintain the sort order
                listAirportList.Insert(ni, sAP)
            Else
                listAirportList.Add(sAP)
            End If
            ' This should make it easier to maintain/update indices
            MakeAirportIndicesLists()
        End If
    End Sub

    Friend Function GetAirportList() As Boolean

        ' PROCEDURE : Load listAirportList from AirportList.dat in the application folder.
        ' NOTE that listAirportList is ALWAYS sorted (ASCII order)

        listAirportList.Clear() : listICAOIndex.Clear() : listIATAIndex.Clear()
        Dim sPath As String = Application.StartupPath & "\AirportList.dat"
        ' The lists are already cleared, so a failed read leaves them empty. The indices are not
        ' built here, so MakeAirportIndicesLists must run before any GetAirportIndex_ lookup.
        If Utilities.ReadTextFile_List(sPath, listAirportList) <= 0 Then
            Return False ' do not show an error msg - this is not a fatal situation!
        End If
        listAirportList.Sort(New Utilities.AsciiCompare())
        Return True
    End Function

    ''' <summary>
    ''' Builds entries of the form "CODE,position", e.g. "KLAX,1234". It then drops from
    ''' Airport_Temp.dat the airports that are now in the main list.
    ''' </summary>
    Friend Sub MakeAirportIndicesLists()

        ' Purpose : Assemble the airport index and IATA CodeLists from listAirportList which get used
        '               for Ascii binary searches when we want to get airports.
        ' Created : 01-Feb-09
        ' Modified: 02-Nov-11

        Dim sAirportItem(), sIndex, sICAO As String
        Dim listTemp As New List(Of String)
        listICAOIndex.Clear() : listIATAIndex.Clear() : listAirports_Temp.Clear()
        ' Add some separating commas for the binary search...
        For nIndex As Integer = 0 To listAirportList.Count - 1
            sIndex = nIndex.ToString
            sAirportItem = Split(listAirportList(nIndex), "|")
            ' Records without exactly 11 fields are left out of both indices.
            If sAirportItem.Count = 11 Then
                listICAOIndex.Add(sAirportItem(9) & "," & sIndex)
                If sAirportItem(10) <> "" Then listIATAIndex.Add(sAirportItem(10) & "," & sIndex)
            End If
        Next
        ' Both indices must be sorted before the temp loop below, which calls
        ' GetAirportIndex_ICAO.
        listICAOIndex.Sort(New Utilities.AsciiCompare())
        listIATAIndex.Sort(New Utilities.AsciiCompare())

        ' Now get the temp airports
        Dim sTempAirportFile As String = Application.StartupPath & "\Airport_Temp.dat"
        If Utilities.ReadTextFile_List(sTempAirportFile, listTemp) <= 0 Then Return

        ' Make a list of ICAOs from the temp list.  
        Dim bWrite As Boolean = False
        ' Runs backwards so RemoveAt does not shift lines not yet visited.
        For i As Integer = listTemp.Count - 1 To 0 Step -1
            sIndex = listTemp(i) : sICAO = sIndex.Substring(0, (sIndex & ",").IndexOf(",")).Trim
            If sICAO <> "" Then
                If GetAirportIndex_ICAO(sICAO) = -1 Then ' not in the main list: keep it here
                    listAirports_Temp.Add(sICAO) ' Sorted later
                Else ' this airport was added to main list. Remove from temp list
                    listTemp.RemoveAt(i) : bWrite = True
                End If
            End If
        Next
        listAirports_Temp.Sort(New Utilities.AsciiCompare())
        ' The file is rewritten only when a line was removed.
        If bWrite Then
            Utilities.WriteTextFile_List(sTempAirportFile, listTemp)
        End If


    End Sub

    Friend Sub MakeTempAirport(ByRef ap As listAP.APListItem)

        ' A new airport has been found, whose position is known but which is not in AirportList.dat
        ' Temp airports are kept in the Airport_Temp.dat file in the app folder.  We find them by
        '  first locating an airport in the listAirports_Temp list.
        ' THIS PROCEDURE SHOULD ONLY BE CALLED IF AN APPROPRIATE ENTRY IS NOT ALREADY IN THE TEMP LIST
        Dim n As Integer, listTemp As New List(Of String)
        Utilities.ReadTextFile_List(Application.StartupPath & "\Airport_Temp.dat", listTemp)
        Dim fLine As String = APListItemToFileLine(ap)
        n = listAirports_Temp.BinarySearch(ap.ICAO, New Utilities.AsciiCompare())
        If n < 0 AndAlso n * -1 < listAirports_Temp.Count AndAlso
            listAirports_Temp.Item(n * -1).Equals(ap.ICAO, StringComparison.OrdinalIgnoreCase) Then n = n * -1
        ' A known code replaces every file line that starts with it. An unknown code is inserted
        ' into listAirports_Temp at its sorted position and its line is appended.
        If n >= 0 Then ' found in list
            For n = 0 To listTemp.Count - 1
                If listTemp(n).StartsWith(ap.ICAO & ",", StringComparison.OrdinalIgnoreCase) Then _
                    listTemp(n) = fLine
            Next
        Else ' not found in list, insert in list
            listAirports_Temp.Insert(n * -1 - 1, ap.ICAO)
            listTemp.Add(fLine)
        End If
        ' ... and rewrite the airport_Temp file
        Utilities.WriteTextFile_List(Application.StartupPath & "\Airport_Temp.dat", listTemp)

    End Sub
#End Region

#Region "   Interface with APListItem"

    Friend Function MakeAirportListItemFromAPListItem(ByRef ap As listAP.APListItem) As String()

        ' Convert an APListItem into an airport data array
        Dim aplist() As String = EmptyAirport("")
        If ap.ICAO = "" Then
            Return EmptyAirport("")
        End If
        aplist(9) = ap.ICAO : aplist(10) = ap.IATA : aplist(2) = ap.City : aplist(3) = ap.Name
        ' An empty city or name is stored as "-", which MakeAPListItemFromAirport turns back into
        ' "".
        If aplist(2).Trim = "" Then aplist(2) = "-"
        If aplist(3).Trim = "" Then aplist(3) = "-"
        ' Without a known position, fields 4 to 6 stay empty and the record reads back with
        ' PositionKnown False.
        If ap.PositionKnown Then
            aplist(4) = RadiansToDDMMmm(ap.Latitude, True)
            aplist(5) = RadiansToDDMMmm(ap.Longitude, False)
            aplist(6) = ap.Elevation.ToString & "M"
        End If
        aplist(7) = ap.Flag_FS9 : aplist(8) = ap.Flag_FSX
        Return aplist
    End Function

    Friend Function MakeAirportListItemFromAPFile(ByRef sPath As String, sICAO As String) As String()

        ' Get an APListItem from a fileline, convert it to an ap, convert the ap to an AP list Item and return it
        Dim ap As New APListItem, item() As String
        Dim listAP As New List(Of String)
        If Utilities.ReadTextFile_List(sPath, listAP) <= 0 Then Return MakeAirportListItemFromAPListItem(ap)
        ' Loop through each entry...
        For n As Integer = 0 To listAP.Count - 1
            ' Empty lines and lines starting with ";" or "\\" are skipped.
            If listAP(n) = "" Or listAP(n).StartsWith(";") Or listAP(n).StartsWith("\\") Then Continue For
            item = Split(listAP(n), ",")
            ' Every other line must have four comma fields. Each line that does not shows its own
            ' message box.
            If item.GetUpperBound(0) = 3 Then
                ' The loop does not stop at a match, so the last matching line wins. With no match
                ' the ICAO stays "" and the blank record is returned.
                If item(0).Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then

                    Dim str As String = listAP(n), str2 As String = Nothing
                    APListItemFromFileLine(str, ap, str2)
                End If
            Else
                MsgBox("This does not appear to be a valid Airport text file")
            End If
        Next n
        Return MakeAirportListItemFromAPListItem(ap)

    End Function
#End Region

End Module
