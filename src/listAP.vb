Option Strict On
Option Explicit On
Option Compare Binary

Imports VB = Microsoft.VisualBasic

Module listAP

#Region "   Private/Friend Items"


    ''' <summary>
    ''' Returns the first word trimmed and upper-cased, e.g. "klax San Diego" gives "KLAX". A
    ''' leading space makes the result "".
    ''' </summary>
    Friend Function ExtractAPDes(sAP As String) As String
        ExtractAPDes = sAP.Substring(0, (sAP & " ").IndexOf(" ")).Trim.ToUpper
    End Function
    ''' <summary>
    ''' UTCOffset_Std and UTCOffset_Sum hold minutes. Latitude and Longitude hold radians, as filled
    ''' by MakeAPListItemFromAirport.
    ''' </summary>
    Public Class APListItem

        Public Sub New()

        End Sub
        Public ICAO As String = ""
        Public IATA As String = ""
        Public City As String = ""
        Public Name As String = ""
        Public HasUTCOffset As Boolean = False
        Public UTCOffset_Std As Integer = 0
        Public UTCOffset_Sum As Integer = 0
        Public Latitude As Double = 0.0
        Public Longitude As Double = 0.0
        Public Elevation As Double = 0.0
        Public PositionKnown As Boolean = False

        Public Flag_FS9 As String = "" ' Whether it appears in the DB for FS9
        Public Flag_FSX As String = "" ' Whether it appears in the DB for FSX

        Public NoAsk As Boolean = False ' True if user has turned off warnings for airport not on list
        Public Valid As Boolean = False

#Region "   Sort interfaces"

        Public Class Compare_ICAO
            Implements IComparer(Of APListItem)

            ''' <summary>
            ''' String.CompareTo uses the current culture, so this order can differ from the
            ''' AsciiCompare order of the airport lists.
            ''' </summary>
            Public Function Compare(ByVal x As APListItem,
                                            ByVal y As APListItem) _
                                        As Integer Implements IComparer(Of APListItem).Compare
                Return x.ICAO.CompareTo(y.ICAO)
            End Function

        End Class

#End Region

    End Class

#End Region

#Region "   Locate an APListItem Index from a List given a code"

    Friend Function GetAPListIndex_ICAO(ByRef listAP As List(Of APListItem), sICAO As String) As Integer

        ' The function name serves as the loop counter and the search runs from the end, so the
        ' last match wins. With no match, or an empty list, the counter ends at -1, which is
        ' returned.
        For GetAPListIndex_ICAO = listAP.Count - 1 To 0 Step -1
            If listAP(GetAPListIndex_ICAO).ICAO.Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then
                Exit Function
            End If
        Next
    End Function
    '---------------------------------------------------------------------------------------
    ' PROCEDURE : GetAPListIndex_Des(listAP, sDes) As integer
    ' PURPOSE   : Given the description of an airport, get the index of the airport in listAP
    '             The initial 3 or 4 letters of sDes are extracted and used to search listAP
    ' INPUT     : A List of APListItem and the 3/4-letter code of the airport to locate
    ' RETURNS   : A numeric (>=0) index or -1 if the ID is not found
    '---------------------------------------------------------------------------------------
    ' DATE      : 02-Nov-11
    '---------------------------------------------------------------------------------------
    '
    Friend Function GetAPListIndex_Des(ByRef listAP As List(Of APListItem), sDes As String) As Integer

        ' This local flag shadows Common.bUseIATA, hence the qualified name below.
        Dim bUseIATA As Boolean = False

        sDes = sDes.Substring(0, (sDes & " ").IndexOf(" ")).Trim.ToUpper
        If Common.bUseIATA Then
            If sDes.StartsWith("*", StringComparison.OrdinalIgnoreCase) Then
                sDes = sDes.Substring(1)
            Else    ' find the index of the airport with this IATA and return it
                bUseIATA = True
            End If
        End If
        ' Codes are compared case-sensitively against the upper-cased search code, so items must
        ' hold upper-case codes. The first match wins.
        For n As Integer = 0 To listAP.Count - 1
            If (bUseIATA AndAlso listAP(n).IATA = sDes) OrElse
                (Not bUseIATA AndAlso listAP(n).ICAO = sDes) Then Return n
        Next n
        Return -1
    End Function

#End Region

#Region "   Airport List item access"

    Friend Function GetAPListItem_Index(ByRef listAP As List(Of APListItem), iIndex As Integer) _
                                                                                    As APListItem
        If iIndex >= 0 AndAlso iIndex < listAP.Count Then Return listAP(iIndex)
        ' Callers must handle Nothing for an index out of range.
        Return Nothing
    End Function
    
    Friend Function GetAPListItem_ICAO(ByRef listAP As List(Of APListItem), sAP As String) _
                                                                                    As APListItem
        Return GetAPListItem_Index(listAP, GetAPListIndex_ICAO(listAP, sAP))
    End Function

    Friend Function GetAPPosition(ByRef listAP As List(Of APListItem), sICAO As String, ByRef nLat As Double, ByRef nLon As Double) As Boolean
        For n As Integer = 0 To listAP.Count - 1
            If listAP(n).ICAO.Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then
                nLat = listAP(n).Latitude
                nLon = listAP(n).Longitude
                Return True
            End If
        Next n
        Return False
    End Function
#End Region

#Region "   Get Airport Name from APList"
    '---------------------------------------------------------------------------------------
    ' PROCEDURE : GetAPDes_Index(listAP, iIndex) As String
    ' RETURNS   : The airport code: the IATA code (or "*" & ICAO if no IATA code is known)
    '             when IATA codes are used, otherwise the ICAO code.
    '---------------------------------------------------------------------------------------
    ' DATE      : 13-Jul-11
    '---------------------------------------------------------------------------------------
    '

#Region "   Airport Name procedure"
    Friend Function GetAPDes_Index(ByRef listAP As List(Of APListItem), iIndex As Integer) As String

        Dim Item As New APListItem
        Item = GetAPListItem_Index(listAP, iIndex)

        If Common.bUseIATA Then
            If Item.IATA <> "" Then
                GetAPDes_Index = Item.IATA
            Else
                GetAPDes_Index = "*" & Item.ICAO
            End If
        Else
            GetAPDes_Index = Item.ICAO
        End If
    End Function

    ''' <summary>
    ''' Builds " (city/name)" from the display flags, e.g. "Paris" and "Orly" give " (Paris/Orly)".
    ''' A name that starts with the city replaces it, e.g. "Paris Orly" gives " (Paris Orly)".
    ''' Returns "" when neither is shown.
    ''' </summary>
    Friend Function MakeAirportName(sCity As String, sName As String) As String


        MakeAirportName = ""
        If bShowAP_City Then MakeAirportName = sCity
        If bShowAP_Name Then
            If MakeAirportName <> "" Then
                If sName.StartsWith(sCity, StringComparison.OrdinalIgnoreCase) Then
                    MakeAirportName = sName
                Else
                    MakeAirportName &= "/" & sName
                End If
            Else
                MakeAirportName = sName
            End If
        End If
        If MakeAirportName <> "" Then MakeAirportName = " (" & MakeAirportName & ")"
    End Function

    Friend Function GetAPName_Index(ByRef listAP As List(Of APListItem), iIndex As Integer) As String

        ' Add a string to the Item to show Name and City in an Airport listbox
        Dim ap As New APListItem, sName As String = ""
        ' An index out of range returns "".
        If iIndex >= 0 AndAlso iIndex < listAP.Count Then
            ap = GetAPListItem_Index(listAP, iIndex)
            sName = GetAPDes_Index(listAP, iIndex) & MakeAirportName(ap.City, ap.Name)
        End If
        Return sName
    End Function
#End Region
#End Region

#Region "   Query listAP"

    ' Is this airport in AirportList.dat?
    Friend Function FinishAPItemInList(ByRef listAP As List(Of APListItem), ap As APListItem, _
                                       iIndex As Integer, ByRef sErrMsg As String) As Boolean

        ' Stores ap at iIndex. A listed airport takes the list data but keeps ap's position, while
        ' an unlisted one is written to the temp file and stored unchanged. Returns False only
        ' when a message was set.
        Dim ap2 As New APListItem
        sErrMsg = ""
        Dim n As Integer = listAirport.GetAirportIndex_ICAO(ap.ICAO)
        If n >= 0 Then
            ap2 = MakeAPListItemFromAirport(listAirport.GetAirportData_ICAO(ap.ICAO))
            ' If the positions are more than 10 nm apart and warnings are on, ap's own data is
            ' kept, with City and Name set to "-".
            If Utilities.CoarseDistance(ap.Latitude, ap.Longitude, ap2.Latitude, ap2.Longitude) > 10 And Not bSuppressWarnings Then
                sErrMsg &= "is more than 10 nm. from the position of " & ap.ICAO & " in AirportList.dat."
                ' ap2 = ap copies the reference, so ap's own City and Name change too.
                ap2 = ap : ap2.City = "-" : ap2.Name = "-"
            End If
            ap2.Latitude = ap.Latitude : ap2.Longitude = ap.Longitude
        Else ' AP position is known but not in list.  Add it to temp list.
            ' Rewrites Airport_Temp.dat once for each such airport.
            listAirport.MakeTempAirport(ap)
            ap2 = ap
        End If
        PutAPItemInList(listAP, ap2, iIndex, False, False)
        Return sErrMsg = ""

    End Function

    ''' <summary>
    ''' Returns True if any item lacks an IATA code; an empty list gives False.
    ''' </summary>
    Friend Function UnknownIATAInAPList(ByRef listAP As List(Of APListItem)) As Boolean

        Dim bFound As Boolean = False
        For n As Integer = 0 To listAP.Count - 1
            If listAP(n).IATA = "" Then bFound = True : Exit For
        Next n
        Return bFound

    End Function

    Friend Function UnknownLocalTimeInAPList(ByRef listAP As List(Of APListItem)) As Boolean

        Dim bFound As Boolean = False
        For n As Integer = 0 To listAP.Count - 1
            If Not listAP(n).HasUTCOffset Then bFound = True : Exit For
        Next n
        Return bFound

    End Function

    Friend Function APPositionKnown_ICAO(ByRef listAP As List(Of APListItem), sICAO As String) As Boolean
        Dim ap As APListItem = GetAPListItem_ICAO(listAP, sICAO)
        If ap Is Nothing OrElse Not ap.PositionKnown Then Return False
        Return True
    End Function

#End Region

#Region "   Add an entry to the APListItem List"

    Friend Function MakeAPListItemFromAirport(aplist() As String) As APListItem

        ' Convert an ap array to an APListItem structure
        Dim ap As New APListItem, sLocalTimeStd As String = "", sLocalTimeSum As String = ""

        ap.ICAO = aplist(9) : ap.IATA = aplist(10) : ap.City = aplist(2)
        If ap.City = "-" Then ap.City = ""
        ap.Name = aplist(3) : If ap.Name = "-" Then ap.Name = ""

        ' An empty field 4 means the position is unknown: the coordinates stay 0 and PositionKnown
        ' stays False.
        If aplist(4) <> "" Then ' Airportlist has known AP position
            ap.Latitude = DDMMmmToRadians(PosToTToolsFormat(aplist(4).Replace(",", ".")))
            ap.Longitude = DDMMmmToRadians(PosToTToolsFormat(aplist(5).Replace(",", ".")))
            ap.Elevation = MakeInt(aplist(6).Replace(",", "."), "")
            ap.PositionKnown = True
        End If

        ' airport file has local time data (if present) for the FP
        GetLocalTimeOffsets(aplist(0), aplist(1), aplist(2), sLocalTimeStd, sLocalTimeSum)
        ' Hours become minutes, e.g. "-5" gives -300. No standard offset clears HasUTCOffset.
        ap.HasUTCOffset = (sLocalTimeStd <> "")
        ap.UTCOffset_Std = MakeInt(Val(sLocalTimeStd) * 60, "")
        ap.UTCOffset_Sum = MakeInt(Val(sLocalTimeSum) * 60, "")

        ap.Flag_FS9 = aplist(7) : ap.Flag_FSX = aplist(8)
        Return ap

    End Function

    Friend Function PutAPItemInList(ByRef listAP As List(Of APListItem), ap As APListItem, _
                                        iIndex As Integer, bSelect As Boolean, _
                                        bUpdateList As Boolean) As Integer

        ' An index in range replaces that item; a negative or too large index appends. The index
        ' used is returned.
        If iIndex >= 0 Then ' modify this entry if it exists
            If iIndex < listAP.Count Then
                listAP(iIndex) = ap
            Else ' assume a new entry by making the index negative
                iIndex = -1
            End If
        End If
        If iIndex < 0 Then
            listAP.Add(ap)
            iIndex = listAP.Count - 1
        End If

        ' update list in Editor if called
        Dim nGoto As Integer
        ' The editor moves its selection to the item only when bSelect is set.
        If bSelect Then
            nGoto = iIndex
        Else
            nGoto = -1
        End If
        FPEditor.APListChanged(-1, bUpdateList, nGoto)

        Return iIndex

    End Function

#End Region

#Region "   DeleteAPListItem"

    Friend Sub DeleteAPListItem_Index(ByRef listAP As List(Of APListItem), iIndex As Integer, bUpdateList As Boolean)
        ' An index out of range is ignored and the editor is not notified.
        If iIndex >= 0 AndAlso iIndex < listAP.Count Then
            listAP.RemoveAt(iIndex)
            FPEditor.APListChanged(-1, bUpdateList, -1)
        End If
    End Sub

    Friend Function DeleteListItemByICAO_AP(ByRef listAP As List(Of APListItem), sAP As String) As Boolean

        ' If exists, delete listAP item corresponding to sAP
        Dim n As Integer = GetAPListIndex_ICAO(listAP, sAP)
        DeleteAPListItem_Index(listAP, n, True)
        Return n >= 0
    End Function
#End Region

#Region "   listAPRef handling"

    Friend Function IATAFromAPListICAO(ByRef listAP As List(Of APListItem), sICAO As String) As String

        ' Looks for an ICAO code in the AP list and returns its IATA code, or "*" & sICAO if not found
        For n As Integer = 0 To listAP.Count - 1
            ' An item found with an empty IATA code gives "", not the "*" form.
            If listAP(n).ICAO.Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then Return listAP(n).IATA
        Next n
        Return "*" & sICAO
    End Function
    '---------------------------------------------------------------------------------------
    ' PROCEDURE : CopyAPList(ByRef listAP_From As List(Of APListItem), ByRef listAP_To As List(Of APListItem))
    ' PURPOSE   : Copy the airport items of one list into another
    ' RETURNS   : Nothing
    '---------------------------------------------------------------------------------------
    ' DATE      : 13-Jul-11
    '---------------------------------------------------------------------------------------
    '
    Friend Sub CopyAPList(ByRef listAP_From As List(Of APListItem), ByRef listAP_To As List(Of APListItem))

        ' Copy ap elements from 1 list to another
        listAP_To.Clear()
        ' Adds references, so both lists share the same APListItem objects.
        For n As Integer = 0 To listAP_From.Count - 1 : listAP_To.Add(listAP_From(n)) : Next

    End Sub

    Friend Function SaveUsedAPs(ByRef listAP As List(Of APListItem), listUsedAPs As List(Of String), _
                                ByRef listReport As List(Of String), bPB As Boolean) As Boolean
        ' bPB is True if a progress bar is updated

        ' ASCII-based search for AP codes in the list of used airports...
        ' Only reason to keep an airport in listAP is that it was used by this FPL...
        Dim ap As APListItem
        Dim nf As Boolean = False
        Dim sMsg As String
        sMsg = "" : nf = False
        ' Runs backwards so RemoveAt does not shift items not yet visited. FinishAPItemInList
        ' replaces at n, so the count holds. listUsedAPs must be sorted with AsciiCompare. Returns
        ' True when an item was removed.
        For n As Integer = listAP.Count - 1 To 0 Step -1
            ap = listAP(n)

            Dim ni As Integer = listUsedAPs.BinarySearch(ap.ICAO, New Utilities.AsciiCompare())
            If ni < 0 AndAlso (-ni - 1) < listUsedAPs.Count AndAlso
                listUsedAPs.Item(-ni - 1).Equals(ap.ICAO, StringComparison.OrdinalIgnoreCase) Then ni = -ni - 1
            If ni >= 0 Then ' if the sAPCode was found in our fpl list then keep it.
                If Not FinishAPItemInList(listAP, ap, n, sMsg) Then ReportAPIssues(listReport, ap, sMsg)
            Else
                listAP.RemoveAt(n)
                nf = True
            End If
            ' One progress step per item, kept or removed.
            If bPB Then IncProgressBar_1(1)
        Next n

        Return nf

    End Function
#End Region

#Region "   Open Select/Info Tree Forms"

    Friend Function OpenSelectAirport() As String

        ' Purpose  : Open TreeForm for Airport selection.  
        Dim listDel As New List(Of String) ' dummy since we are not deleting anything

        ' Cleared first, so closing the tree without a selection returns "".
        sLastICAOSelected = ""

        TreeView.Initialize()
        TreeView.bTree_Airport = True
        TreeView.sTitle = "Select Airport"

        ' Both callbacks must be set before ShowTree.
        TreeView.pCheckedNode_AP = AddressOf tv_AfterCheck
        TreeView.pAirportNameNodeText = AddressOf tv_MakeNodeText

        TreeView.nOpenAtIndex_AP = -1
        TreeView.sInstructions = "Double-click on airport of interest"
        TreeView.bExitOnDblClick = True
        TreeView.ShowTree()
        Return sLastICAOSelected

    End Function

    Friend Sub OpenGetAirportInfo(nIndex As Integer)

        Dim listOpen As New List(Of String)

        sLastICAOSelected = ""

        TreeView.Initialize()
        TreeView.bTree_Airport = True
        TreeView.sTitle = "Airport Information"

        TreeView.pCheckedNode_AP = AddressOf tv_AfterCheck
        TreeView.pAirportNameNodeText = AddressOf tv_MakeNodeText

        TreeView.nOpenAtIndex_AP = nIndex
        TreeView.sInstructions = "Double-click on an airport to open the Airport Editor"
        TreeView.bExitOnDblClick = True
        TreeView.ShowTree()

        If sLastICAOSelected = "" Then Exit Sub
        listOpen.Add(sLastICAOSelected)
        Common.OpenAirportEditor(listOpen)

    End Sub

    Private Function tv_MakeNodeText(ByRef aplist() As String) As String

        ' Purpose  : Build a node text for the Airport List tree
        Dim str2 As String
        Dim sNodeName As String
        Dim fpl(10) As String
        Dim sLocalTimeStd As String = "", sLocalTimeSum As String = ""

        ' A "-" in field 0 marks the blank record from EmptyAirport.
        If aplist(0) <> "-" Then
            GetLocalTimeOffsets(aplist(0), aplist(1), aplist(2), sLocalTimeStd, sLocalTimeSum)
            If sLocalTimeSum = "" Then
                sLocalTimeSum = "n/a"
            End If
            str2 = " - Standard: " & sLocalTimeStd & "  Summer: " & sLocalTimeSum
        Else
            str2 = " - insufficient information"
        End If
        ' Keep to Des_Index here
        sNodeName = aplist(9) : If aplist(10) <> "" Then sNodeName &= "/" & aplist(10)

        Return sNodeName & " - Pos: " & aplist(4) & "   " & aplist(5) & "    Alt: " & aplist(6) & "    UTC Offset (hr)" & str2

    End Function

    Private Sub tv_AfterCheck(nIndex As Integer)

        ' nIndex is a position in listAirportList. One out of range gives the blank record, whose
        ' field 9 is "", so nothing counts as selected.
        sLastICAOSelected = listAirport.GetAirportData_Index(nIndex)(9)

    End Sub


#End Region

End Module
