Option Explicit On

Imports System.IO
Imports System.Text


Module Compiler


#Region " Shared Constants, Variables and Structures "

    ' definition of generic BGL file header
    Private Const BGLHEADER_SIZE As Integer = 252
    ''' <summary>
    ''' Offset of the index record count, just before INDEX_START.
    ''' </summary>
    Private Const BGLHEADER_INDEX_QTY As Integer = 168
    Private BGLHEADER_0() As Byte = {1, 0, &H56, &H9D, &H98, 0, &HAA, &H62, _
        &H67, &HFF, &HFF, &HFF, &HFF, &HFF, 0, 0}
    Private BGLHEADER_H2E As Byte = BGLHEADER_INDEX_QTY
    Private BGLHEADER_H76() As Byte = {&H21, &H43, &H65, &H87}
    Private BGLHEADER_H94 As Byte = &HCA

    ' file header
    Private Const INDEX_START As Integer = 172
    ''' <summary>
    ''' An index record holds quantity, size, constant 1, ID and data offset, at 0, 4, 8, 12 and 16.
    ''' </summary>
    Private Const INDEX_RECSIZE As Integer = 20
    Private Const INDEX_QTY As Integer = 0
    Private Const DATA_QTY As Integer = 0
    Private Const DATA_RECSIZE As Integer = 4
    Private Const DATA_UNKNOWN As Integer = 8
    Private Const DATA_ID As Integer = 12
    Private Const DATA_ID_AP As Integer = 1
    Private Const DATA_ID_AC As Integer = 2
    Private Const DATA_ID_FP_FS9 As Integer = 3
    Private Const DATA_ID_SC_FS9 As Integer = 4
    Private Const DATA_ID_FP_FSX As Integer = 5
    Private Const DATA_ID_SC_FSX As Integer = 6
    Private Const DATA_OFFSET As Integer = 16
    Private Const ITEM_OFFSET As Integer = 4
    Private Const ITEM_INDEX_SIZE As Integer = 8

    ' airport data
    Private Const AP_ICAO As Integer = 0
    Private Const AP_LAT As Integer = 4
    Private Const AP_LON As Integer = 8
    Private Const AP_ELEV As Integer = 12
    Private Const AP_SIZE As Integer = 16
    ''' <summary>
    ''' Scale between the stored 32-bit integers and Latitude/Longitude; CompileAirports divides by
    ''' the same constants.
    ''' </summary>
    Private Const KLAT As Double = 1.570521485534928E-07
    Private Const KLON As Double = 1.4629180792671596E-09

    ' Name of a dummy airport file header (used for compiling raw plans)
    Private Const DUMMY_AP_FILEITEM_ICAO As String = "*#@"

    'sector crossing table
    Private Const SC_FPREF As Integer = 0
    Private Const SC_ENTRY As Integer = 4

    Private Const SC_EXIT_FS9 As Integer = 6            ' FS9
    Private Const SC_EXIT_FSX As Integer = 8            ' FSX

    'aircraft data
    Private Const AC_RECSIZE As Integer = 0
    Private Const AC_REFNO As Integer = 4
    Private Const AC_CRUISE As Integer = 8
    Private Const AC_TITLE As Integer = 10

    'flight plan header data
    Private Const FP_RECLEN As Integer = 0
    Private Const FP_FPREF As Integer = 4
    Private Const FP_ACREFNO As Integer = 8
    Private Const FP_ACREG As Integer = 12
    Private Const FP_LEVEL As Integer = 20
    Private Const FP_OTHERDATA As Integer = 21
    Private Const FP_LEGS_START As Integer = 22

    'flight leg data
    Private Const LEG_ALT_FN_DIV As Integer = 1024
    Private Const LEG_REPEAT_MASK As Integer = &H7
    Private Const LEG_IFR_VFR_MASK As Integer = &H10 ' in FP_OTHERDATA

    Private Const LEG_USEFN_MASK As Integer = &H1
    Private Const LEG_TNG_MASK As Integer = &H2
    Private Const Leg_USERETA_MASK As Integer = &H80

    Private Const LEG_SIZE As Integer = 12 ' FS9

    Private Const SC_RECLEN As Integer = 0
    Private Const SC_SREF As Integer = 4
    Private Const SC_SC_START As Integer = 8
    Private Const SC_SC_FPREF As Integer = 0
    Private Const SC_SC_ENTRY As UInt32 = 4
    Private Const SC_SC_EXIT As UInt32 = 6
    Private Const SC_SC_SIZE_FS9 As Integer = 8
    Private Const SC_SC_SIZE_FSX As Integer = 12

    Private Const TWO_PI As Double = 2 * Math.PI
    Private Const NM_PER_RAD As Double = (180 * 60 / Math.PI)

    ''' <summary>
    ''' 2^24, the scale of the FSX time fraction.
    ''' </summary>
    Private Const BIT_24 As Integer = 16777216
    Private Const BIT_25 As Integer = 33554432

    Private nAITimeBytes As Integer
    Private nLeg_DepTime As Integer
    Private nLeg_ArrTime As Integer
    Private nLeg_Dest As Integer
    Private nLeg_Alt_FN As Integer
    Private nLeg_Flags As Integer
    Private nLeg_Size As Integer

    Private bCompiledAIFP_Normal As Boolean = False
#End Region

#Region " Compiler "


    Private bHeader(BGLHEADER_SIZE - 1) As Byte             ' BGL file header data
    Private bAP() As Byte                                   ' airport data
    Private bAC() As Byte                                   ' aircraft data
    Private bFP() As Byte                                   ' flightplan data
    Private bSC() As Byte                                   ' sector crossing data

    Private listSC As List(Of SC)
    Private nFPs As Integer
    Private listAP_Compile As New List(Of listAP.APListItem)

    '
    ' Specific reverse sort class will place the dummy airport at the top of the index
    '
    Private Class Compare_ICAO_Reverse
        Implements IComparer(Of listAP.APListItem)

        Public Function _
        Compare(ByVal x As listAP.APListItem, ByVal y As listAP.APListItem) As Integer _
        Implements IComparer(Of listAP.APListItem).Compare
            ' Keys are the first four characters, padded with spaces and reversed, so "EGLL"
            ' compares as "LLGE" and the dummy "*#@" as " @#*". A leading space sorts before every
            ' other printable character, which puts the dummy first in the index.
            Return String.Compare( _
                StrReverse((x.ICAO & "    ").Substring(0, 4)), _
                StrReverse((y.ICAO & "    ").Substring(0, 4)), StringComparison.OrdinalIgnoreCase)
        End Function

    End Class


    ''' <summary>
    ''' Repeat intervals in minutes, indexed by the 3-bit repeat code, from hourly through daily
    ''' (1440) to weekly (10080). Index 7 is the weekly case that both time coders shift by 1440.
    ''' </summary>
    Dim nRepeat_M() As Integer = {60, 120, 240, 360, 480, 720, 1440, 10080}


    ''
    ''   SYNOPSIS    bResult = DecompileTrafficBGL(sTrafficPath, listAP, listAC, listFP, bDayEncoding_FSX)
    ''
    ''   PARAMETERS  sTrafficPath, filespec of existing traffic file
    ''               listAP, list to fill with the airports
    ''               listAC, list to fill with the aircraft
    ''               listFP, list to fill with the flightplans
    ''               bDayEncoding_FSX, TRUE if the times use the FSX encoding
    ''
    ''   RETURNS bResult, TRUE = Traffic file successfully decompiled, FALSE = abort
    ''
    ''   DESCRIPTION Read the airports, aircraft and flightplans of a traffic file
    ''               into the (in-memory) listings.
    ''
    Friend Function DecompileTrafficBGL(ByRef sTrafficPath As String, ByRef listAP As List(Of listAP.APListItem), ByRef listAC As List(Of listAC.ACListItem), _
        ByRef listFP As List(Of ListFP.FPListItem), ByVal bDayEncoding_FSX As Boolean) _
    As Boolean
        Dim Header(BGLHEADER_SIZE - 1) As Byte
        Dim aData(1000) As Byte

        Dim fs As FileStream = Nothing

        Dim nPos, nLen, nID, nOffset, iTableData As Integer
        Dim sResult As String
        Dim fi As FileInfo
        Dim nACsBefore As Integer = listAC.Count ' in merge mode listAC already holds aircraft

        Dim bDefaultDates() As Byte = {1, 0, &H56, &H9D, &H98, 0, &HAA, &H62, _
            &H67, &HFF, &HFF, &HFF, &HFF, &HFF, 0, 0, 0, 0}

        sResult = ""

        DecompileTrafficBGL = True

        bCompiledAIFP_Normal = False

        'open the file
        Try
            fi = New FileInfo(sTrafficPath)
            fs = fi.OpenRead()

            'read header
            fs.Read(Header, 0, BGLHEADER_SIZE)

            'check header
            If CheckTrafficFile(Header, False) Then
                ' Index records are 20 bytes each and start at 172. Each of the four records is
                ' dispatched on its ID field, not on its position.
                nPos = INDEX_START

                ' next process each of the items in the file
                For iTableData = DATA_ID_AP To 4
                    'get offset of data block
                    nOffset = BitConverter.ToUInt32(Header, nPos + DATA_OFFSET)
                    nID = BitConverter.ToUInt32(Header, nPos + DATA_ID)

                    nPos += INDEX_RECSIZE

                    ' assume this data item goes to end of file
                    If iTableData < 0 Then
                        nLen = CInt(BitConverter.ToUInt32(Header, nPos + DATA_OFFSET)) - nOffset
                    Else
                        ' Each block is read from its offset to the end of the file. Each decoder
                        ' stops at the end of its own index.
                        nLen = fs.Length - nOffset
                    End If

                    ' aData only grows. ReDim to nLen - 1 gives exactly nLen bytes.
                    If nLen > UBound(aData) Then ReDim aData(nLen - 1)
                    fs.Position = nOffset
                    fs.Read(aData, 0, nLen)

                    sResult = ""
                    Select Case nID
                        Case DATA_ID_AP
                            sResult = DecompileAirports(aData, nOffset, listAP)

                        Case DATA_ID_AC
                            sResult = DecompileAircraft(aData, nOffset, listAC)

                        Case DATA_ID_FP_FS9, DATA_ID_FP_FSX
                            bFSX_Format = nID = DATA_ID_FP_FSX
                            sResult = DecompileFlightPlans(aData, nOffset, listFP, bDayEncoding_FSX)

                        Case DATA_ID_SC_FS9, DATA_ID_SC_FSX
                            ' the sector crossing table is ignored

                        Case Else
                            sResult = "Unexpected data found in file"
                    End Select

                    If bAbort Then Exit For
                    If sResult <> "" Then
                        MsgBox(sResult)
                        Exit For
                    End If

                Next iTableData

                DecompileTrafficBGL = False

                ' CompileAircraft halves cruise speeds unless it compiles raw, and a raw compile
                ' writes no dummy airport. So only files marked by a dummy get their speeds
                ' doubled back. Integer halving drops odd values: 251 is stored as 125 and read
                ' back as 250.
                If bCompiledAIFP_Normal Then
                    Dim i As Integer
                    For i = nACsBefore To listAC.Count - 1
                        listAC(i).Cruise += listAC(i).Cruise
                    Next i
                End If

            Else
                MsgBox("""" & sTrafficPath & """ is not a MSFS traffic file.")
            End If

        Catch Err As Exception
            MsgBox("Unable to decompile """ & sTrafficPath & """." & vbCrLf & Err.Message)
            DecompileTrafficBGL = True

        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

        Return (Not (DecompileTrafficBGL Or bAbort))
    End Function

    ''
    '' REF     29-02-2000 FS2000 Technical Reference, Traffic File Formats
    ''         26-12-2000 FS2000 File Formats Appendix, - CONVFS.DOC
    ''
    Private Function DecompileAirports(ByRef data() As Byte, ByVal iStart As Integer, ByRef listAP As List(Of listAP.APListItem)) As String
        Dim apItem As listAP.APListItem
        Dim iIndex, iItem, nItems As Integer
        Dim sICAO As String = ""

        If Not listAP Is Nothing Then
            ' The index is a run of 8-byte entries that ends where the first item's data starts,
            ' so the first item's file offset minus the block start is the index length. Example:
            ' a block at 1000 with its first item at 1024 gives nItems 23 and entries at 0, 8 and
            ' 16.
            nItems = CInt(BitConverter.ToUInt32(data, ITEM_OFFSET)) - iStart - 1

            'START THE PROGRESS BAR
            NewProgressBar_2(nItems \ ITEM_INDEX_SIZE, "Decompiling Airports", "Airports")

            For iIndex = 0 To nItems Step ITEM_INDEX_SIZE
                IncProgressBar_2(1)
                If bAbort Then Exit For
                apItem = New listAP.APListItem()

                ' Index offsets are absolute file positions; subtracting iStart makes them
                ' positions within aData.
                iItem = BitConverter.ToInt32(data, iIndex + ITEM_OFFSET) - iStart
                GetStringFromBytes(apItem.ICAO, data, iItem + AP_ICAO, 4)
                'One validness check (not a perfect check, but increases likelyhood if OK).
                'There should not be duplicate airport items.
                If Not apItem.ICAO.Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then
                    sICAO = apItem.ICAO
                    apItem.Latitude = BitConverter.ToInt32(data, iItem + AP_LAT) * KLAT
                    apItem.Longitude = BitConverter.ToInt32(data, iItem + AP_LON) * KLON
                    apItem.Elevation = BitConverter.ToInt32(data, iItem + AP_ELEV)
                    apItem.PositionKnown = True
                    apItem.Valid = True
                    ' A raw compile writes no dummy, so a dummy at 0/0/0 marks a normal compile.
                    ' The dummy itself is never added to listAP.
                    If apItem.ICAO.Equals(DUMMY_AP_FILEITEM_ICAO, StringComparison.OrdinalIgnoreCase) AndAlso _
                                apItem.Latitude = 0 AndAlso apItem.Longitude = 0 AndAlso apItem.Elevation = 0 Then
                        'If the dummy airport (placed first in list) is located at 0/0/0 then must be bCompiledAI_FP_Normal
                        bCompiledAIFP_Normal = True
                    Else
                        listAP.Add(apItem)
                    End If
                End If
            Next iIndex

            CloseProgressBar_2()

        End If

        Return ""
    End Function

    Private Function DecompileAircraft(ByRef data() As Byte, ByVal iStart As Integer, ByRef listAC As List(Of listAC.ACListItem)) As String
        Dim acItem As listAC.ACListItem
        Dim iIndex, iItem, nItems As Integer
        If Not listAC Is Nothing Then

            nItems = CInt(BitConverter.ToUInt32(data, ITEM_OFFSET)) - iStart - 1

            'START THE PROGRESS BAR
            NewProgressBar_2(nItems \ ITEM_INDEX_SIZE, "Decompiling Aircraft", "Aircraft")

            For iIndex = 0 To nItems Step ITEM_INDEX_SIZE
                IncProgressBar_2(1)
                If bAbort Then Exit For
                acItem = New listAC.ACListItem()

                iItem = BitConverter.ToInt32(data, iIndex + ITEM_OFFSET) - iStart
                ' Reference numbers are stored one lower than in memory, because CompileAircraft
                ' writes RefNo - 1.
                acItem.RefNo = BitConverter.ToUInt16(data, iItem + AC_REFNO) + 1
                acItem.Cruise = BitConverter.ToUInt16(data, iItem + AC_CRUISE)
                GetStringFromBytes(acItem.Title, data, iItem + AC_TITLE, -1)

                acItem.Valid = True
                ' An all-empty entry sets the normal-compile flag and is not listed.
                If acItem.RefNo = 0 AndAlso acItem.Cruise = 0 AndAlso acItem.Title = "" Then
                    'If first aircraft in the list is dummy AC, then must be bCompiledAI_FP_Normal
                    bCompiledAIFP_Normal = True
                Else
                    listAC.Add(acItem)
                End If
            Next iIndex

            CloseProgressBar_2()
        End If
        Return ""
    End Function

    Private Function DecompileFlightPlans(ByRef data() As Byte, ByVal iStart As Integer, ByRef listFP As List(Of ListFP.FPListItem), ByVal bDayEncoding_FSX As Boolean) As String
        Dim fpItem As ListFP.FPListItem
        Dim leg As ListFP.FPListItem.Leg
        Dim iIndex, iItem, iLegsEnd, iLeg, iRepeat, nItems As Integer
        Dim iOtherData As Byte
        Dim nAltFN As UInt32
        If Not listFP Is Nothing Then

            ' Leg offsets depend on bFSX_Format, which the caller sets from the block ID just
            ' before this call.
            SetLegOffsets()

            'get number of items
            nItems = CInt(BitConverter.ToUInt32(data, ITEM_OFFSET)) - iStart - 1

            'START THE PROGRESS BAR
            NewProgressBar_2(nItems \ ITEM_INDEX_SIZE, "Decompiling Flight Plans", "Flight Plans")

            'work through the index
            For iIndex = 0 To nItems Step ITEM_INDEX_SIZE
                IncProgressBar_2(1)
                If bAbort Then Exit For
                fpItem = New ListFP.FPListItem()

                iItem = BitConverter.ToInt32(data, iIndex + ITEM_OFFSET) - iStart
                ' Stored as ACRefNo - 1 by CompileFlightPlans.
                fpItem.ACRefNo = BitConverter.ToUInt16(data, iItem + FP_ACREFNO) + 1
                GetStringFromBytes(fpItem.ACReg, data, iItem + FP_ACREG, -1)
                fpItem.Level = data(iItem + FP_LEVEL)
                iOtherData = data(iItem + FP_OTHERDATA)
                iRepeat = iOtherData And LEG_REPEAT_MASK
                fpItem.Repeat = nRepeat_M(iRepeat)

                If (iOtherData And LEG_IFR_VFR_MASK) > 0 Then
                    fpItem.IFR = 1
                Else
                    fpItem.IFR = 0
                End If

                iLeg = iItem + FP_LEGS_START
                ' FP_RECLEN counts the 22-byte header plus all legs. Three FS9 legs give 22 + 36 =
                ' 58.
                iLegsEnd = iItem + BitConverter.ToInt32(data, iItem + FP_RECLEN) - 1
                While iLeg < iLegsEnd
                    leg = New ListFP.FPListItem.Leg()

                    iOtherData = data(iLeg + nLeg_Flags)
                    If (iOtherData And LEG_USEFN_MASK) > 0 Then
                        leg.UseFN = 1
                    Else
                        leg.UseFN = 0
                    End If
                    leg.TNG = (iOtherData And LEG_TNG_MASK) > 0
                    GetStringFromBytes(leg.Dest_ICAO, data, iLeg + nLeg_Dest, 4)

                    ' next two bytes contain the altitude, next byte the frequency number
                    nAltFN = data(iLeg + nLeg_Alt_FN + 2)
                    nAltFN <<= 16
                    nAltFN += BitConverter.ToUInt16(data, iLeg + nLeg_Alt_FN)
                    leg.Alt = nAltFN Mod LEG_ALT_FN_DIV
                    leg.FN = nAltFN \ LEG_ALT_FN_DIV

                    ' departure and arrival time need decoding
                    If bFSX_Format Then
                        leg.DepTime = DecodeAITime(BitConverter.ToUInt32(data, iLeg + nLeg_DepTime), bDayEncoding_FSX)
                        leg.ArrTime = DecodeAITime(BitConverter.ToUInt32(data, iLeg + nLeg_ArrTime), bDayEncoding_FSX)
                    Else
                        leg.DepTime = DecodeAITime(BitConverter.ToUInt16(data, iLeg + nLeg_DepTime), bDayEncoding_FSX)
                        leg.ArrTime = DecodeAITime(BitConverter.ToUInt16(data, iLeg + nLeg_ArrTime), bDayEncoding_FSX)
                    End If

                    leg.Duration = leg.ArrTime - leg.DepTime
                    ' An arrival past the end of the interval wraps. A daily departure at 1380
                    ' with arrival 60 gives -1320 + 1440 = 120 minutes.
                    If leg.Duration < 0 Then leg.Duration += fpItem.Repeat

                    fpItem.Legs.Add(leg)
                    iLeg += nLeg_Size
                End While

                'there is no obvious way to determine whether or not a flight plan is valid first time round
                fpItem.Valid = True

                listFP.Add(fpItem)

            Next iIndex

            CloseProgressBar_2()

        End If

        Return ""
    End Function

    ''
    ''   SYNOPSIS    nResult = nCompileTraffic(sTrafficPath, listFP, listAP, listAC)
    ''
    ''   PARAMETERS  sTrafficPath, filespec of pre-existing traffic file
    ''
    ''               listFP, in-memory list of flightplans
    ''
    ''               listAP, in-memory list of airport names
    ''
    ''               listAC, in-memory list of available aircraft types
    ''
    ''   RETURNS     nResult, TRUE = Compile succesfull, FALSE = abort.
    ''
    ''   DESCRIPTION Given the specified (in-memory) listings of flightplans, airport locations
    ''               and aircraft types, compile these into an uncompressed "sector crossing" format
    ''               traffic file.
    ''
    Public Function CompileTrafficFile( _
        ByRef sTrafficPath As String, _
        ByRef listFP As List(Of ListFP.FPListItem), _
        ByRef listAP As List(Of listAP.APListItem), _
        ByRef listAC As List(Of listAC.ACListItem), _
        ByVal fFSVer As Integer _
    ) As Boolean

        ' traffic file
        Dim fs As FileStream = Nothing

        Dim bBadBGL As Boolean = False

        ' fFSVer 1 selects the FSX layout; any other value gives FS9.
        bFSX_Format = fFSVer = 1

        ' write the compiled traffic file

        Try

            ' write out the common start of the traffic file

            CopyBytes(BGLHEADER_0, bHeader, 0, 16)
            ' bHeader is module level and keeps its bytes between compiles, so the fixed part is
            ' cleared each time.
            For i As Integer = 16 To 167
                bHeader(i) = 0
            Next i
            ' The names give the offsets in hex: &H2E = 46, &H76 = 118, &H94 = 148.
            bHeader(46) = BGLHEADER_H2E
            CopyBytes(BGLHEADER_H76, bHeader, 118, 4)
            bHeader(148) = BGLHEADER_H94
            ' Four index records follow at INDEX_START. 172 + 4 * 20 = 252 = BGLHEADER_SIZE, so
            ' the data starts right after the header.
            CopyBytes(BitConverter.GetBytes(4), bHeader, BGLHEADER_INDEX_QTY, 4)


            ' compile the airport data, and update the index and airport data size fields
            Dim nIndexOffset, nDataOffset As Integer
            Dim nAP, nAC, nFP, nLastEntry, nSC As Integer
            Dim indexItem As Integer

            nIndexOffset = INDEX_START
            nDataOffset = BGLHEADER_SIZE

            ' The airports are copied so that the dummy insert and the sorts do not change the
            ' caller's list. listAC, by contrast, is sorted in place by CompileAircraft.
            listAP_Compile.Clear()
            For indexItem = 0 To listAP.Count - 1
                listAP_Compile.Add(listAP(indexItem))
            Next indexItem

            nAP = CompileAirports(listAP_Compile, nDataOffset)
            If nAP = 0 OrElse bAbort Then
                ' No file has been opened yet, so the existing traffic file stays as it is.
                GoTo CompileTraffic_Fail
            End If
            MakeIndexRecord(DATA_ID_AP, AP_SIZE, listAP_Compile.Count, nIndexOffset, nDataOffset)
            nIndexOffset += INDEX_RECSIZE
            nDataOffset += nAP

            ' compile the aircraft data, and update the index and aircraft data size fields
            nAC = CompileAircraft(listAC, nDataOffset)
            If nAC = 0 OrElse bAbort Then
                GoTo CompileTraffic_Fail
            End If
            ' Aircraft records vary in length, so the size field is 0. Airport records use the
            ' fixed AP_SIZE.
            MakeIndexRecord(DATA_ID_AC, 0, listAC.Count, nIndexOffset, nDataOffset)
            nIndexOffset += INDEX_RECSIZE
            nDataOffset += nAC


            ' compile the flightplan data and update the index entry and flightplan data size fields
            nFP = CompileFlightPlans(listFP, nDataOffset)
            If nFP = 0 Then
                ' compile flight plans should tell the user whats the problem
                GoTo CompileTraffic_Fail
            End If

            If bFSX_Format Then
                indexItem = DATA_ID_FP_FSX
                nLastEntry = DATA_ID_SC_FSX
            Else
                indexItem = DATA_ID_FP_FS9
                nLastEntry = DATA_ID_SC_FS9
            End If

            ' The record count is nFPs, the number of kept plans, not listFP.Count.
            MakeIndexRecord(indexItem, 0, nFPs, nIndexOffset, nDataOffset)
            nIndexOffset += INDEX_RECSIZE
            nDataOffset += nFP

            ' compile the sector table
            CompileSectorTables(listFP, listAP_Compile, listAC, nDataOffset)

            ' if an error occurred during the compiling of the sector tables - listSC will be empty
            If listSC.Count = 0 OrElse bAbort Then
                GoTo CompileTraffic_Fail
            End If
            ' This record is made before the file is written because the header goes first. Its
            ' count is the number of sectors, which the later removal of crossings does not
            ' change.
            MakeIndexRecord(nLastEntry, 0, listSC.Count, nIndexOffset, nDataOffset)
            ' A negative result from BackupFile leaves the file unwritten and reports failure.
            If BackupFile(sTrafficPath) >= 0 Then
                Dim fi As New FileInfo(sTrafficPath)
                fs = fi.Create()

                ' write the traffc file header
                fs.Write(bHeader, 0, BGLHEADER_SIZE)

                ' write the data entries
                fs.Write(bAP, 0, nAP)
                fs.Write(bAC, 0, nAC)
                fs.Write(bFP, 0, nFP)

                ' release the memory used by the aircraft and flight plan data
                bAC = New Byte(0) {}
                bFP = New Byte(0) {}

                ' write the sector table
                nSC = MakeSectorCrossingTable(listFP, fs.Position)
                ' MakeSectorCrossingTable received fs.Position, the offset just past the flight
                ' plans, as the table's absolute start.
                If Not bAbort Then
                    fs.Write(bSC, 0, nSC)
                End If
            Else
                bBadBGL = True
            End If

        Catch Err As Exception
            MsgBox("Unable to save traffic file  """ & sTrafficPath & """." & vbCrLf & Err.Message)
            bBadBGL = True

        Finally
            'if the file was opened then we need to close it
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If

        End Try
        Return (Not (bBadBGL Or bAbort))

CompileTraffic_Fail:
        Return False
    End Function


    ''
    ''  FUNCTION    nDataSize = CompileAirports
    ''
    ''  PARAMETERS  listAP, in-memory list of known airport locations
    ''
    ''  RETURNS     nDataSize, number of bytes to add to file
    ''
    ''  DESCRIPTION Uses listAP to compile the airport data in binary format ready for
    ''              writing to the traffic file.
    ''
    Private Function CompileAirports(ByRef listAP As List(Of listAP.APListItem), ByVal nOffset As Integer) As Integer
        Dim apItem As listAP.APListItem
        Dim iAP, iItem, iIndex, nAP, iByte As Integer

        If Not bCompileRaw Then
            ' add a dummy airport at the start of the airports,
            ' so that we can detect a RAW flight plan
            apItem = New listAP.APListItem()
            apItem.ICAO = DUMMY_AP_FILEITEM_ICAO
            listAP.Insert(0, apItem)
        End If

        'START THE PROGRESS BAR
        nAP = listAP.Count
        NewProgressBar_2(nAP, "Compiling Airports", "Airports")

        'sort 
        listAP.Sort(New Compare_ICAO_Reverse())

        'create data structures
        ReDim bAP(nAP * (ITEM_INDEX_SIZE + AP_SIZE))

        'populate data lists
        iItem = 0   'byte in airport item
        ' The index of nAP 8-byte entries comes first and the 16-byte records follow. The return
        ' value is the total size, nAP * 24.
        iIndex = nAP * ITEM_INDEX_SIZE
        For iAP = 0 To nAP - 1

            'keep the progress bar interactive...
            IncProgressBar_2(1)
            If bAbort Then
                Exit For
            End If
            apItem = listAP.Item(iAP)
            CopyBytes(GetBytesFromString(apItem.ICAO.ToUpper()), bAP, iItem, 4)
            ' The stored offset is absolute, since nOffset is where this block starts in the file.
            CopyBytes(BitConverter.GetBytes(nOffset + iIndex), bAP, iItem + ITEM_OFFSET, 4)

            For iByte = 0 To 3
                bAP(iIndex + AP_ICAO + iByte) = bAP(iItem + iByte)
            Next iByte

            CopyBytes(BitConverter.GetBytes(CInt(apItem.Latitude / KLAT)), bAP, iIndex + AP_LAT, 4)
            CopyBytes(BitConverter.GetBytes(CInt(apItem.Longitude / KLON)), bAP, iIndex + AP_LON, 4)
            CopyBytes(BitConverter.GetBytes(CInt(apItem.Elevation)), bAP, iIndex + AP_ELEV, 4)

            iIndex += AP_SIZE
            iItem += ITEM_INDEX_SIZE

        Next iAP

        CloseProgressBar_2()

        Return iIndex
    End Function

    ''
    ''  FUNCTION    nDataSize = CompileAircraft
    ''
    ''  PARAMETERS  listAC, in-memory list of known aircraft types
    ''
    ''  RETURNS     nDataSize, number of bytes to add to file
    ''
    ''  DESCRIPTION Compile the in-memory listing of known aircraft types into a sequence of binary
    ''              data suitable for writing to the traffic file.
    ''
    Private Function CompileAircraft(ByRef listAC As List(Of listAC.ACListItem), ByVal nOffset As Integer) As Integer
        Dim acItem As listAC.ACListItem

        Dim iAC, iItem, iIndex, nAC, nItemSize As Integer
        Dim iValue As UInt32
        Dim iTitle As Integer

        'START THE PROGRESS BAR
        nAC = listAC.Count
        NewProgressBar_2(nAC, "Compiling Aircraft", "Aircraft")

        'sort 
        listAC.Sort(New listAC.ACListItem.Compare_Refno)

        ' size of item includes any extended field for longer aircraft names
        iItem = 0
        ' The buffer holds the total title length plus AC_TITLE header bytes and one terminator
        ' per record. A 4-character title makes a 15-byte record.
        For iAC = 0 To nAC - 1
            iItem += listAC(iAC).Title.Length
        Next iAC

        'create data structure
        ReDim bAC(nAC * (ITEM_INDEX_SIZE + AC_TITLE + 1) + iItem)

        iItem = 0   'byte in aircraft item
        iIndex = nAC * ITEM_INDEX_SIZE
        For iAC = 0 To nAC - 1

            'keep the progress bar interactive...
            IncProgressBar_2(1)
            If bAbort Then
                Exit For
            End If

            acItem = listAC.Item(iAC)

            ' This is one lower than RefNo, matching the +1 on decode. The same value is the index
            ' key and the record's AC_REFNO.
            iValue = acItem.RefNo - 1
            CopyBytes(BitConverter.GetBytes(iValue), bAC, iItem, 4)
            CopyBytes(BitConverter.GetBytes(nOffset + iIndex), bAC, iItem + ITEM_OFFSET, 4)

            nItemSize = acItem.Title.Length + 1

            CopyBytes(BitConverter.GetBytes(iValue), bAC, iIndex + AC_REFNO, 4)
            iTitle = acItem.Cruise

            ' cruise speeds in the compiled aircraft files are double the "real world" speeds
            If Not bCompileRaw Then
                iTitle \= 2
            End If
            ' Four bytes are written at offset 8, so bytes 10 and 11 fall where the title starts.
            ' The title must be copied after this line, and decoding reads only a UInt16 at
            ' AC_CRUISE.
            CopyBytes(BitConverter.GetBytes(iTitle), bAC, iIndex + AC_CRUISE, 4)
            ' The zero terminator is not copied from the string. It comes from bAC having been
            ' zeroed by ReDim, with room kept by the extra byte in nItemSize.
            CopyBytes(GetBytesFromString(acItem.Title & ""), bAC, iIndex + AC_TITLE, nItemSize)
            nItemSize += AC_TITLE
            ' Only two bytes are written, so bytes 2 and 3 of the record stay zero.
            CopyBytes(BitConverter.GetBytes(nItemSize), bAC, iIndex + AC_RECSIZE, 2)

            iIndex += nItemSize
            iItem += ITEM_INDEX_SIZE

        Next iAC

        CloseProgressBar_2()
        Return iIndex
    End Function

    ''
    ''  FUNCTION    nDataSize = CompileFlightPlans(nID)
    ''
    ''  RETURNS     nDataSize number of bytes to add to the traffic file
    ''
    ''  DESCRIPTION Compile the in-memory listing of known flightplans into
    ''              a sequence of binary data suitable for writing to the 
    ''              traffic file.
    ''
    Private Function CompileFlightPlans(ByRef listFP As List(Of ListFP.FPListItem), ByVal nOffset As Integer) As Integer
        Dim fpItem As ListFP.FPListItem
        Dim leg As ListFP.FPListItem.Leg

        Dim iFP, iLegTotal, iLeg, nFP, nIndex, iRepeat, iItem, iIndex As Integer

        'START THE PROGRESS BAR
        nFP = listFP.Count
        NewProgressBar_2(nFP, "Compiling Flight Plans", "Flight Plans")

        'We cant just go through the listFP as we need to filter out screened out flight plans
        iLegTotal = 0
        nFPs = 0
        For iFP = 0 To nFP - 1
            ' A negative ACRefNo marks a plan removed by the filters. Such plans get no index
            ' entry and no flight plan reference.
            If listFP(iFP).ACRefNo >= 0 Then
                nFPs += 1
                iLegTotal += listFP(iFP).Legs.Count
            End If
        Next iFP

        'create data structures
        SetLegOffsets()
        ' 22 is FP_LEGS_START, the fixed header of each plan. SetLegOffsets must run first so that
        ' nLeg_Size matches the format.
        ReDim bFP(nFPs * (ITEM_INDEX_SIZE + 22) + iLegTotal * nLeg_Size)

        iItem = 0   'byte in flightplan item
        iIndex = nFPs * ITEM_INDEX_SIZE
        ' Flight plan references run upward from -nFPs - 1, one per kept plan, so three plans get
        ' -4, -3 and -2. CompileSectorTables repeats the same numbering and filter, so both loops
        ' must walk listFP in the same order.
        nIndex = -nFPs - 1
        For iFP = 0 To nFP - 1

            'keep the progress bar interactive...
            IncProgressBar_2(1)
            If bAbort Then
                Exit For
            End If

            fpItem = listFP(iFP)

            If fpItem.ACRefNo >= 0 Then

                CopyBytes(BitConverter.GetBytes(nIndex), bFP, iItem, 4)
                CopyBytes(BitConverter.GetBytes(nOffset + iIndex), bFP, iItem + ITEM_OFFSET, 4)

                For iRepeat = 0 To 7
                    If fpItem.Repeat = nRepeat_M(iRepeat) Then Exit For
                Next iRepeat

                'iRepeat now contains the proper value to store
                CopyBytes(BitConverter.GetBytes(FP_LEGS_START + (fpItem.Legs.Count * nLeg_Size)), bFP, iIndex + FP_RECLEN, 4)
                CopyBytes(BitConverter.GetBytes(nIndex), bFP, iIndex + FP_FPREF, 4)
                CopyBytes(BitConverter.GetBytes(fpItem.ACRefNo - 1), bFP, iIndex + FP_ACREFNO, 4)
                ' At most 8 bytes of the registration are written, because the field ends at
                ' FP_LEVEL.
                CopyBytes(GetBytesFromString(fpItem.ACReg & ""), bFP, iIndex + FP_ACREG, 8)
                bFP(iIndex + FP_LEVEL) = fpItem.Level
                ' Bit 4 holds the IFR flag, which is read back through LEG_IFR_VFR_MASK, and bits
                ' 0 to 2 hold the repeat index. Repeat is expected to be one of the nRepeat_M
                ' values; if none matches, the search loop leaves iRepeat at 8.
                bFP(iIndex + FP_OTHERDATA) = ((fpItem.IFR And LEG_USEFN_MASK) << 4) + iRepeat

                iIndex += FP_LEGS_START
                iLegTotal = fpItem.Legs.Count

                For iLeg = 0 To iLegTotal - 1
                    leg = fpItem.Legs.Item(iLeg)
                    CopyBytes(BitConverter.GetBytes(EncodeAITime(leg.DepTime, iRepeat, fpItem.Repeat)), bFP, iIndex + nLeg_DepTime, nAITimeBytes)
                    ' Arrival is encoded from departure plus duration, so a leg that crosses the
                    ' end of the repeat interval wraps.
                    CopyBytes(BitConverter.GetBytes(EncodeAITime(leg.DepTime + leg.Duration, iRepeat, fpItem.Repeat)), bFP, iIndex + nLeg_ArrTime, nAITimeBytes)
                    CopyBytes(GetBytesFromString(leg.Dest_ICAO), bFP, iIndex + nLeg_Dest, 4)
                    ' CopyBytes copies all four bytes of the Integer here, because nBytes 3 is not
                    ' less than its upper bound of 3. The zero high byte therefore lands in the
                    ' flags byte, so the flags must be written after this line. Example: FN 3 and
                    ' Alt 350 pack to 3 * 1024 + 350 = 3422 in the low 24 bits.
                    CopyBytes(BitConverter.GetBytes((leg.FN << 10) + (leg.Alt And &H3FF)), bFP, iIndex + nLeg_Alt_FN, 3)
                    ' CByte(True) is 255 in Visual Basic, so masking with LEG_TNG_MASK leaves only
                    ' bit 1. UseFN supplies bit 0.
                    bFP(iIndex + nLeg_Flags) = (leg.UseFN And LEG_USEFN_MASK) _
                            + (CByte(leg.TNG) And LEG_TNG_MASK)
                    iIndex += nLeg_Size

                Next iLeg

                nIndex += 1
                iItem += ITEM_INDEX_SIZE

            End If

        Next iFP
        CloseProgressBar_2()
        Return iIndex

    End Function

    ''
    ''  METHOD      Compile_FP_SectorTables
    ''
    ''  PARAMETERS  listFP
    ''              listAP
    ''
    ''  Returns     none.
    ''
    ''  DESCRIPTION
    ''              Compiles a sector table from the listed flight plans.
    ''              The sector table lists each of the sectors that
    ''              a flight will pass thru as would normally listed in AI traffic.bgl
    ''
    Private Function CompileSectorTables(ByRef listFP As List(Of ListFP.FPListItem), ByRef listAP As List(Of listAP.APListItem), ByRef listAC As List(Of listAC.ACListItem), ByVal nOffset As Integer) As Boolean
        Dim fpItem As ListFP.FPListItem
        Dim leg As ListFP.FPListItem.Leg

        'length (in radians) of current leg
        Dim nLength As Double
        Dim nBearing As Double
        Dim nCruiseMin As Double
        Dim nDist, nDist_Prev, nDist_Max, nDist_Half As Double
        Dim nLegTime As Integer

        Dim sSector, sSector_1, sSector_Prev, sSector_Last, sSector_Next, sSector_Half As UInt32

        Dim iRepeat, iLegs, iLeg As Integer

        Dim nID, nFPRef As Integer

        Dim nTime_Entry As UInt32
        Dim nTime_Exit As UInt32
        Dim nTime_Entry_Final As UInt32
        Dim nLat_1, nLon_1, nLat_2, nLon_2 As Double

        Dim bFirstLeg As Boolean
        Dim bSameSector As Boolean
        Dim bSameSectorFirst As Boolean

        ' flight plan references count up from -nFPs - 1, as in the compiled flight plan index
        nFPRef = -nFPs - 1

        ' The sort below uses Compare_ICAO because GetAirportPosition binary-searches with that
        ' comparer. bAP is already built, so the file keeps its reverse order.
        NewProgressBar_2(listFP.Count, "Compiling Sector Table", "Sector Table")

        ' It makes for faster processing if when searching for airports if the list of airports is sorted in
        ' a specific order, so order them now
        listAP.Sort(New listAP.APListItem.Compare_ICAO)

        ' create an empty sector list for the sector crossing tables
        listSC = New List(Of SC)

        For Each fpItem In listFP
            ' skip flight plans erased by the filters
            If fpItem.ACRefNo >= 0 Then

                IncProgressBar_2(1)
                If bAbort Then
                    Exit For
                End If

                'record the identity number of the aircraft
                nID = fpItem.ACRefNo

                ' find the aircraft cruise speed in the aircraft type list
                fpItem.Cruise = 2
                For iLegs = 0 To listAC.Count - 1
                    If nID = listAC(iLegs).RefNo Then
                        ' Taking Cruise as nautical miles per hour, dividing by NM_PER_RAD and 60
                        ' gives radians per minute, the same unit as nLength / nLegTime. 300 gives
                        ' about 0.00145. If no RefNo matches, Cruise stays 2.
                        fpItem.Cruise = listAC(iLegs).Cruise / NM_PER_RAD / 60
                        Exit For
                    End If
                Next iLegs

                ' find the index of the repeat interval
                For iRepeat = 0 To 7
                    If fpItem.Repeat = nRepeat_M(iRepeat) Then Exit For
                Next iRepeat

                ' Each kept plan needs at least one leg, because Legs(iLegs - 1) is read below.
                iLegs = fpItem.Legs.Count

                ' start at the destination of the last leg, where the flight plan loops back to
                GetAirportPosition(fpItem.Legs(iLegs - 1).Dest_ICAO, listAP, nLat_2, nLon_2)
                sSector_Prev = SectorFromPosition(nLat_2, nLon_2)
                sSector_Last = sSector_Prev

                ' work through each leg of the flightplan
                bSameSector = False
                bFirstLeg = False
                bSameSectorFirst = True

                For iLeg = 0 To iLegs - 1
                    leg = fpItem.Legs.Item(iLeg)

                    ' we now need the arrival airport location
                    ' (lat_2/lon_2 contain the departure airport position and
                    ' lat_1/lon_1 the arrival airport position)
                    GetAirportPosition(leg.Dest_ICAO, listAP, nLat_1, nLon_1)
                    ' The result of GetAirportPosition is not checked. After the first leg, an
                    ' unknown ICAO leaves the previous coordinates, so the leg counts as staying
                    ' in the same sector.
                    sSector_1 = SectorFromPosition(nLat_1, nLon_1)

                    If sSector_1 = sSector_Prev Then
                        ' A leg within one sector is stored with entry and exit 0.
                        ' SaveSectorCrossing keeps it because the entry is 0, and
                        ' MakeSectorCrossingTable later drops repeats of one plan.
                        SaveSectorCrossing(sSector_Prev, nFPRef, 0, 0)
                        If iLeg = 0 Then
                            bSameSectorFirst = False
                        End If
                        bSameSector = True
                    Else

                        ' work out the distance and bearing between the two airports
                        GreatCircle(nLat_2, nLon_2, nLat_1, nLon_1, nLength, nBearing, True)

                        ' If the sectors differ but the distance is zero, the rest of this plan's
                        ' legs are abandoned.
                        If nLength = 0 Then
                            Exit For
                        End If

                        ' compute the speed for this leg from the leg time (less 15 minutes each
                        ' for departure and arrival) - otherwise use the aircraft cruise speed
                        nLegTime = leg.Duration - 15 - 15

                        If leg.TNG Or nLegTime <= 0 Then
                            nCruiseMin = fpItem.Cruise
                        Else
                            nCruiseMin = nLength / nLegTime
                        End If

                        nDist = 0

                        ' work through each sector along the leg
                        sSector = sSector_Prev

                        While sSector <> sSector_1

                            ' determine the distance at which the aircraft leaves the current sector
                            nDist_Prev = nDist

                            'Dont search more than 100 NM further than the current distance.
                            nDist_Max = nDist_Prev + 0.029088820866572156
                            ' 0.029088820866572156 is 100 / NM_PER_RAD, so each step looks at most
                            ' 100 NM ahead, capped at the end of the leg.
                            If nDist_Max > nLength Then nDist_Max = nLength

                            ' work out the sector the aircraft is entering
                            sSector_Next = SectorFromDistAndHeading(nLat_2, nLon_2, nDist_Max, nBearing)
                            ' If the point at nDist_Max is still in the current sector, the walk
                            ' along this leg stops.
                            If sSector_Next = sSector Then Exit While

                            ' binary search for the distance at which the aircraft enters the next sector
                            While nDist_Prev < nDist_Max - 2.9088820866572157E-05  ' about 0.1 NM
                                nDist_Half = (nDist_Prev + nDist_Max) / 2
                                sSector_Half = SectorFromDistAndHeading(nLat_2, nLon_2, nDist_Half, nBearing)
                                If sSector_Half = sSector Then
                                    nDist_Prev = nDist_Half

                                Else
                                    nDist_Max = nDist_Half
                                    sSector_Next = sSector_Half

                                End If
                            End While
                            sSector = sSector_Next
                            ' The entry time below is departure plus 15 minutes plus distance over
                            ' speed. 100 NM at 300 per hour after a departure at 600 gives 600 +
                            ' 15 + 20 = 635.
                            nDist = nDist_Max

                            ' time when it entered this sector (resolution is minutes)
                            nTime_Entry = EncodeAITime(leg.DepTime + 15 + CInt(nDist / nCruiseMin), iRepeat, fpItem.Repeat)

                            If bSameSectorFirst Then
                                ' the first entry time closes the sector the flight plan started in
                                nTime_Entry_Final = nTime_Entry
                                bFirstLeg = True
                                bSameSectorFirst = False
                            ElseIf Not bSameSector Then
                                ' A sector's crossing is saved only once the next entry time is
                                ' known. nTime_Exit, the time it entered sSector_Last, becomes its
                                ' entry, and nTime_Entry becomes its exit.
                                SaveSectorCrossing(sSector_Last, nFPRef, nTime_Exit, nTime_Entry)
                            End If

                            bSameSector = False

                            ' time when it left the previous sector
                            nTime_Exit = nTime_Entry
                            sSector_Last = sSector

                        End While

                    End If

                    'reset for next leg
                    sSector_Prev = sSector_1
                    nLat_2 = nLat_1
                    nLon_2 = nLon_1
                Next iLeg

                ' The start sector's crossing wraps the repeat boundary. It is entered at the last
                ' entry time and left at the first, and is saved only after the whole loop has
                ' been walked.
                If bFirstLeg And Not bSameSector Then
                    SaveSectorCrossing(sSector_Prev, nFPRef, nTime_Exit, nTime_Entry_Final)
                End If

                ' This advances once per kept plan, in step with CompileFlightPlans.
                nFPRef = nFPRef + 1

            End If  ' if deleted flightplan

        Next fpItem

        CloseProgressBar_2()
        Return True

    End Function

    ''
    ''  FUNCTION    iResult   = nMakeSectorCrossingTable
    ''
    ''  PARAMETERS  listFP, listing containg flight plan data
    ''              
    ''  RETURNS     iResult,
    ''
    ''  DESCRIPTION Given the binary compiled flightplan data and the intermediate
    ''              "sector crossing" data in listSC, create the unsorted binary formatted
    ''              sector crossing table that can be appended to the end of the traffic file.
    ''
    Private Function MakeSectorCrossingTable(ByRef listFP As List(Of ListFP.FPListItem), ByVal nOffset As Long) As Integer
        Dim sc1 As SC.Crossing

        Dim iSector, nCrossings, nSize As Integer

        Dim iItem As Integer        ' current offset in bSC
        Dim nIndex As Integer       ' offset of crossing data items (basically the first entry in the sector table
        Dim iIndex As Integer       ' current offset in sector crossing table
        Dim iCrossing As Integer    ' current crossing item

        NewProgressBar_2(listSC.Count, "Building Sector Crossing Table", "Sector Crossings")

        If bFSX_Format Then
            nSize = SC_SC_SIZE_FSX
        Else
            nSize = SC_SC_SIZE_FS9
        End If

        ' count the crossings of all sectors
        nCrossings = 0
        For iSector = 0 To listSC.Count - 1
            nCrossings += listSC(iSector).Crossings.Count
        Next iSector

        iItem = 0   'byte in sector crossing index
        nIndex = listSC.Count * ITEM_INDEX_SIZE
        ' Layout: one 8-byte index entry (sector, offset) per sector, then for each sector an
        ' 8-byte header (length, sector) followed by crossings of nSize bytes. Reserving
        ' ITEM_INDEX_SIZE per crossing covers every header, since each sector has at least one
        ' crossing. The return value is the number of bytes used.
        iIndex = (nIndex) + ((ITEM_INDEX_SIZE + nSize) * nCrossings)

        ReDim bSC(iIndex)

        ' populate data lists
        For iSector = 0 To listSC.Count - 1

            'keep the progress bar interactive...
            IncProgressBar_2(1)
            If bAbort Then Return 0

            ' sort the crosses table into ascending entry time (FP referance used when entry times the same)
            listSC(iSector).Crossings.Sort(New Compare_Entry())

            ' remove repeated zero entry crossings of the same flight plan at the start of the list
            iCrossing = 1
            ' After sorting, crossings with entry 0 come first, ordered by FPRef. Repeats of one
            ' plan are therefore adjacent, and only the first is kept.
            While iCrossing < listSC(iSector).Crossings.Count
                If listSC(iSector).Crossings(iCrossing).Time_Entry <> 0 Then Exit While
                If listSC(iSector).Crossings(iCrossing).FPRef = listSC(iSector).Crossings(iCrossing - 1).FPRef Then
                    listSC(iSector).Crossings.RemoveAt(iCrossing)
                    nCrossings -= 1
                Else
                    iCrossing += 1
                End If

            End While
            nCrossings = listSC(iSector).Crossings.Count


            'the first value of the index is the sector ID
            CopyBytes(BitConverter.GetBytes(listSC(iSector).Sector), bSC, iItem, 4)

            'second value in index is the offset of the data block
            CopyBytes(BitConverter.GetBytes(CInt(nOffset) + nIndex), bSC, iItem + ITEM_OFFSET, 4)

            ' The index entry points to nOffset + nIndex, the absolute file position of this
            ' sector's block.
            iItem = iItem + 8

            ' The block length includes the 8-byte header. Three FS9 crossings give 3 * 8 + 8 =
            ' 32.
            CopyBytes(BitConverter.GetBytes(nCrossings * nSize + 8), bSC, nIndex, 4)
            CopyBytes(BitConverter.GetBytes(listSC(iSector).Sector), bSC, nIndex + ITEM_OFFSET, 4)
            nIndex = nIndex + 8

            If bFSX_Format Then
                For iCrossing = 0 To nCrossings - 1
                    sc1 = listSC(iSector).Crossings.Item(iCrossing)
                    CopyBytes(BitConverter.GetBytes(sc1.FPRef), bSC, nIndex, 4)
                    CopyBytes(BitConverter.GetBytes(sc1.Time_Entry), bSC, nIndex + 4, 4)
                    CopyBytes(BitConverter.GetBytes(sc1.Time_Exit), bSC, nIndex + 8, 4)
                    nIndex += nSize
                Next iCrossing
            Else
                For iCrossing = 0 To nCrossings - 1
                    sc1 = listSC(iSector).Crossings.Item(iCrossing)
                    CopyBytes(BitConverter.GetBytes(sc1.FPRef), bSC, nIndex, 4)
                    ' FS9 times fit in 16 bits: a 3-bit repeat index above a 13-bit fraction.
                    CopyBytes(BitConverter.GetBytes(CUShort(sc1.Time_Entry)), bSC, nIndex + 4, 2)
                    CopyBytes(BitConverter.GetBytes(CUShort(sc1.Time_Exit)), bSC, nIndex + 6, 2)
                    nIndex += nSize
                Next iCrossing

            End If
        Next iSector

        CloseProgressBar_2()
        Return nIndex

    End Function

#End Region

#Region " General for compiler and decompiler "

    ''' <summary>
    ''' Returns True when an aircraft title matches sTitle, ignoring case. A read error shows a
    ''' message and returns False.
    ''' </summary>
    Friend Function FindACInTrafficFile(ByRef sTrafficPath As String, ByRef sTitle As String) As Boolean
        ' traffic file
        Dim fs As FileStream = Nothing

        ' file offset
        Dim iItem As Integer

        ' offset of the aircraft item
        Dim nRefno As Integer

        'reusable standard buffer
        Dim Header(BGLHEADER_SIZE - 1) As Byte
        Dim aData As Byte()

        ' for file handling
        Dim sICAO As String = ""
        Dim nData As Int32
        Dim nDataSize As Integer
        Dim nItems As Integer

        ReDim aData(1000)

        iItem = INDEX_START

        ' open the file
        Try
            Dim fi As New FileInfo(sTrafficPath)
            fs = fi.OpenRead()

            'read header
            fs.Read(Header, 0, BGLHEADER_SIZE)

            iItem = 192 ' aircraft section is the 2nd index entry, where each entry is 20 bytes long

            ' get the start of the section
            nData = BitConverter.ToUInt32(Header, iItem + DATA_OFFSET)

            ' the aircraft data block ends where the next data block starts
            iItem += INDEX_RECSIZE
            nDataSize = CInt(BitConverter.ToUInt32(Header, iItem + DATA_OFFSET)) - nData
            If nDataSize > UBound(aData) Then ReDim aData(nDataSize - 1)
            fs.Position() = CInt(nData)
            fs.Read(aData, 0, nDataSize)

            nItems = CInt(BitConverter.ToUInt32(aData, ITEM_OFFSET)) - nData - 1

            For iItem = 0 To nItems Step ITEM_INDEX_SIZE
                nRefno = BitConverter.ToInt32(aData, iItem + ITEM_OFFSET) - nData
                GetStringFromBytes(sICAO, aData, nRefno + AC_TITLE, -1)
                If sTitle.Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
            Next iItem

        Catch Err As Exception
            MsgBox("Unable to open file """ & sTrafficPath & """." & vbCrLf & Err.Message)

        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If

        End Try

        Return False
    End Function

    ''
    ''  METHOD      CheckTrafficFile
    ''
    ''  PARAMETERS  header = first bytes of a possible traffic.bgl file
    ''              bFS9Only = accept FS9 flight plans only
    ''
    ''  RETURNS     TRUE if the header contains the correct hex values for the start of a
    ''              traffic.bgl header
    ''
    ''  DESCRIPTION Check to see if the header is of a valid traffic file or not.

    Private Function CheckTrafficFile(ByRef header() As Byte, ByVal bFS9Only As Boolean) As Boolean
        Dim iItem As Integer

        For iItem = 0 To UBound(BGLHEADER_0)
            If header(iItem) <> BGLHEADER_0(iItem) Then
                Exit For
            End If
        Next iItem
        If iItem > UBound(BGLHEADER_0) Then
            ' 184, 204 and 224 are the ID fields (offset 12) of the index records at 172, 192 and
            ' 212. bFS9Only refuses FSX flight plan blocks.
            If (header(184) = DATA_ID_AP AndAlso header(204) = DATA_ID_AC _
                        AndAlso ((header(224) = DATA_ID_FP_FS9) Or (Not bFS9Only AndAlso header(224) = DATA_ID_FP_FSX))) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns 1 for a traffic file, 0 for a missing or other file, and -1 when reading fails.
    ''' </summary>
    Public Function IsTrafficFile(ByVal sPath As String, ByVal bFS9Only As Boolean) As Integer
        'reusable standard buffer
        Dim fi As FileInfo
        Dim fs As FileStream
        Dim header(BGLHEADER_SIZE) As Byte
        Try
            If FileExists(sPath, False) Then
                fi = New FileInfo(sPath)
                fs = fi.OpenRead()
                ' 225 bytes reach the last ID checked, at 224.
                fs.Read(header, 0, 225)
                fs.Close()
                fs.Dispose()
                If CheckTrafficFile(header, bFS9Only) Then
                    Return 1
                Else
                    Return 0
                End If

            Else
                Return 0

            End If
        Catch Err As Exception
            Return -1

        End Try
    End Function

    ''
    ''  METHOD      CopyBytes
    ''
    ''  PARAMETERS  bSource, byte array containing new data
    ''              bDest, existing data buffer
    ''              nOffset, first byte in bDest to modify
    ''              nBytes, number of bytes to modify
    ''
    ''  DESCRIPTION Overwrite nBytes from bSource onto the bDest buffer
    ''              starting at offset nOffset.
    ''
    Private Sub CopyBytes(ByVal bSource() As Byte, ByRef bDest() As Byte, _
        ByVal nOffset As Integer, ByVal nBytes As Integer)
        Dim iByte As Integer
        Dim nSize As Integer

        nSize = UBound(bSource)
        ' This copies min(length of bSource, nBytes) bytes. When nBytes equals UBound(bSource),
        ' the whole source is copied, one byte more than nBytes.
        If nBytes < nSize Then
            nSize = nBytes - 1
        End If
        For iByte = 0 To nSize
            bDest(nOffset + iByte) = bSource(iByte)
        Next iByte
        For iByte = iByte To nSize
            bDest(nOffset + iByte) = 0
        Next iByte

    End Sub

    ''
    ''  FUNCTION    bBuffer = GetBytesFromString(sString)
    ''
    ''  PARAMETERS  sString, text to convert
    ''
    ''  RETURNS     bBuffer, byte array
    ''
    ''  DESCRIPTION Convert the text into its ASCII bytes.
    ''
    Private Function GetBytesFromString(ByRef sString As String) As Byte()
        Dim byteConvert As New System.Text.ASCIIEncoding

        Return byteConvert.GetBytes(sString)
    End Function


    ''
    ''  SUB         GetStringfromBytes(sString, aByte, iChr, nChr)
    ''
    ''  PARAMETERS  sString, string to be updated with the zero terminated text (iChr to aByte)
    ''              aByte, byte array containing text
    ''              iChr, start of text in aByte
    ''              nChr, number of characters to maximum add to sString (or -1 for an "infinite" maximum)
    ''
    ''  DESCRIPTION Convert character values ranging from 0 to 255 into their
    ''              standard unicode (0 to 65535) equivalents.
    ''
    Private Sub GetStringFromBytes(ByRef sString As String, ByRef aByte() As Byte, ByVal iChr As Integer, ByVal nChr As Integer)
        sString = ""
        ' Reading stops at a zero byte or after nChr characters. With -1 the count never reaches
        ' 0, so only a terminator stops it, and without one the index runs past the array and
        ' throws.
        Do While aByte(iChr) <> 0
            sString = sString & Chr(aByte(iChr))
            nChr += -1
            If nChr = 0 Then Exit Sub
            iChr += 1
        Loop
        sString = sString & ""

    End Sub


    ''
    ''  FUNCTION    time = EncodeAITime(nTime, iRepeat, nRepeat)
    ''
    ''  PARAMETERS  nTime, time (in minutes) that we want to encode
    ''
    ''              iRepeat, index into repeating interval list
    ''
    ''              nRepeat, repeat time in minutes for the flight plan
    ''
    ''  RETURNS     time, uint32 word with the encoded time
    ''
    ''  DESCRIPTION Encode the time as a fraction of the repeat interval, in the low 24 bits (FSX)
    ''              or the low 13 bits (FS9), with the repeat index in the bits above.
    ''
    Private Function EncodeAITime(ByVal nTime As Integer, ByVal iRepeat As Integer, ByVal nRepeat As Integer) As UInt32

        If bFSX_Format Then
            ' FSX encodes within a 0 to $1000000 24 bit system

            If iRepeat = 7 Then
                ' for weekly repeating loops exclude all times before the offset 1440
                ' and handle time wrap if time less than 1440, this avoid ambiguity in decoding
                nTime -= 1440
                ' Weekly example: 100 minutes becomes 100 - 1440 + 10080 = 8740. DecodeAITime adds
                ' 1440 and subtracts 10080, giving 100 again.
                If nTime < 0 Then
                    nTime += 10080
                End If
            End If

            ' The time is stored as a fraction of the repeat interval scaled by 2^24, with the
            ' repeat index from bit 24 up. Example: daily (index 6, 1440) at 720 minutes gives
            ' &H800000 plus 6 << 24. Times past the interval wrap through the mask: daily 1500
            ' gives 699051, which decodes to 60.
            Return (iRepeat << 24) + (CUInt(nTime / nRepeat * BIT_24) And &HFFFFFF)

        Else
            ' FS9 and earlier encode within a range of 0 to $1fff in accordance
            ' with one of 8 repeating cycles
            Dim nSteps As Integer           ' encoded time
            Dim nLoops As Integer           ' time decoded again
            Dim nDecTime As Integer

            'we encode the time and increment until the time decodes at the right time
            nDecTime = nTime

            ' The loop takes the smallest step count that decodes back to at least nTime, so FS9
            ' times round up. Example: daily, nTime 1 gives 2 * 8192 \ 1440 = 11 steps, and 11 *
            ' 1440 \ 8192 = 1.
            Do
                nSteps = (nDecTime * 8192) \ nRepeat
                nLoops = (nSteps * nRepeat) \ 8192
                If nLoops >= nTime Then Exit Do
                nDecTime += 1
            Loop

            ' A time equal to the repeat interval gives 8192 steps, which the 13-bit mask turns
            ' into 0.
            Return (iRepeat << 13) + (nSteps And &H1FFF)
        End If
    End Function

    ''
    ''  FUNCTION    nTime = DecodeAITime(time)
    ''
    ''  PARAMETERS  time, the word to decode
    ''              bDayEncoding, TRUE if we expect the day of the week
    ''
    ''  RETURNS     nTime, time in minutes
    ''
    Private Function DecodeAITime(ByVal time As UInt32, ByVal bDayEncoding_FSX As Boolean) As Integer
        Dim nRepeatIndex As Integer

        If bFSX_Format Or bDayEncoding_FSX Then
            ' get the day and split adjacent repeats
            nRepeatIndex = CInt(time >> 24)
            DecodeAITime = CInt((time And &HFFFFFF) / &H1000000 * nRepeat_M(nRepeatIndex))
            If nRepeatIndex = 7 Then
                ' This undoes the 1440 minute shift that EncodeAITime applies to weekly plans.
                DecodeAITime += 1440

                ' once again, handle the circumstance of where a time would extend beyond
                ' the week span
                If DecodeAITime >= 10080 Then DecodeAITime -= 10080
            End If

        Else
            ' get the day and split adjacent repeats
            nRepeatIndex = CInt(time >> 13)
            ' Example: a daily FS9 word with fraction 4096 decodes to 4096 * 1440 \ 8192 = 720
            ' minutes.
            DecodeAITime = (time And &H1FFF) * nRepeat_M(nRepeatIndex) \ &H2000
        End If

    End Function

    ''
    ''  METHOD      MakeIndexRecord
    ''
    ''  PARAMETERS  nID,
    ''              nSize,
    ''              nQty,
    ''              nOffset_Index,
    ''              nOffset_Data
    ''
    ''  DESCRIPTION Write the parameters to the correct part of the header
    ''
    ''              nID, number to copy to (nOffset_Index + 12)
    ''              nSize, number to copy to (nOffset_Index + 4)
    ''              nQty, number to copy to (nOffset_Index)
    ''              nOffset_Index, block offset of this index block
    ''              nOffset_Data, offset to data referenced by this index
    ''
    Private Sub MakeIndexRecord(ByVal nID As Integer, ByVal nSize As Integer, ByVal nQty As Integer, _
                ByVal nOffset_Index As Integer, ByVal nOffset_Data As Integer)
        ' head data block to modify (item_ID)
        CopyBytes(BitConverter.GetBytes(nID), bHeader, nOffset_Index + DATA_ID, 4)

        ' head data block to modify (item_size)
        CopyBytes(BitConverter.GetBytes(nSize), bHeader, nOffset_Index + 4, 4)

        ' head data block to modify (item_list)
        CopyBytes(BitConverter.GetBytes(nQty), bHeader, nOffset_Index + 0, 4)

        ' head data block to modify (item_offset)
        CopyBytes(BitConverter.GetBytes(nOffset_Data), bHeader, nOffset_Index + DATA_OFFSET, 4)

        ' head data block to modify (item_unknown)
        CopyBytes(BitConverter.GetBytes(1), bHeader, nOffset_Index + 8, 4)

    End Sub

    ''
    ''  FUNCTION    bResult = SaveSectorCrossing(nSector, nFPRef, nTime_Entry, nTime_Exit)
    ''
    ''  PARAMETERS  nSector, sector number
    ''              nFPRef, address of flightplan
    ''              nTime_Entry, time of entry arrival in sector
    ''              nTime_Exit, time left sector
    ''
    ''  RETURNS     bResult, TRUE if the crossing was added
    ''
    ''  DESCRIPTION Add the sector crossing to list of sector crossings with a similar sector number
    ''              - where the array of sector crossings is held in listSC. If there is no sector
    ''              with the corresponding sector number, add a new SC to listSC.
    ''
    Private Function SaveSectorCrossing(ByVal nSector As UInt32, _
                ByVal nFPRef As Integer, _
                ByVal nTime_Entry As UInt32, _
                ByVal nTime_Exit As UInt32) As Boolean
        Dim iSector As Integer
        Dim sc As New SC
        Dim crossing As SC.Crossing

        ' A crossing with equal non-zero entry and exit is dropped. Crossings with entry 0 are
        ' always kept.
        If nTime_Entry <> nTime_Exit OrElse nTime_Entry = 0 Then
            crossing = New SC.Crossing(nFPRef)
            crossing.FPRef = nFPRef
            crossing.Time_Entry = nTime_Entry
            crossing.Time_Exit = nTime_Exit

            sc.Sector = nSector
            iSector = listSC.BinarySearch(sc, New Compare_Sector())

            If iSector < 0 Then
                'no sector crossing with nSector number exists
                Dim nSC As New SC()
                nSC.Sector = nSector
                nSC.Crossings.Add(crossing)
                ' listSC stays sorted by sector, because the complement of a negative BinarySearch
                ' result is the insertion point. -3 inserts at 2.
                listSC.Insert(iSector Xor &HFFFFFFFF, nSC)
            Else
                'add to existing list of SC
                listSC(iSector).Crossings.Add(crossing)
            End If
            Return True
        End If
        Return False
    End Function

    Private Class Compare_Sector
        Implements IComparer(Of SC)

        Public Function Compare(ByVal x As SC, ByVal y As SC) As Integer Implements IComparer(Of SC).Compare
            If x.Sector < y.Sector Then
                Return -1
            ElseIf x.Sector = y.Sector Then
                Return 0
            Else
                Return 1
            End If
        End Function
    End Class

    Private Class Compare_Entry
        Implements IComparer(Of SC.Crossing)

        Public Function Compare(ByVal x As SC.Crossing, ByVal y As SC.Crossing) As Integer Implements IComparer(Of SC.Crossing).Compare
            If x.Time_Entry < y.Time_Entry Then
                Return -1
            ElseIf x.Time_Entry = y.Time_Entry Then
                ' Equal zero entries are ordered by FPRef so that repeats can be dropped. Other
                ' ties return 0, and List.Sort does not preserve their order.
                If x.Time_Entry = 0 Then
                    Return x.FPRef - y.FPRef
                Else
                    Return 0
                End If
            Else
                Return 1
            End If
        End Function
    End Class

    ''
    ''  METHOD      SetLegOffsets
    ''
    ''  DESCRIPTION Give the parameters defining any variation in fields the leg data
    ''              between FS9 and FSX.
    ''
    Private Sub SetLegOffsets()
        ' FSX USES 4 BYTE DEPARTURE AND ARRIVAL TIMES, FS9 2 BYTE TIMES
        If bFSX_Format Then
            nLeg_Size = 16
            nAITimeBytes = 4
        Else
            nLeg_Size = 12
            nAITimeBytes = 2
        End If
        ' FS9 leg: times at 0 and 2, destination at 4, Alt/FN at 8, flags at 11, 12 bytes in all.
        ' FSX leg: 0, 4, 8, 12, 15, 16 bytes in all.
        nLeg_DepTime = 0
        nLeg_ArrTime = nAITimeBytes
        nLeg_Dest = nLeg_ArrTime + nAITimeBytes
        nLeg_Alt_FN = nLeg_Dest + 4
        nLeg_Flags = nLeg_Alt_FN + 3
    End Sub

    ''
    '' Given an airport ICAO, return latitude and longitude in degrees (decimal)
    ''
    Friend Function GetAirportPosition(ByVal sICAO As String, ByRef listAP As List(Of listAP.APListItem), ByRef nLat As Double, ByRef nLon As Double) As Boolean
        Dim apItem As New listAP.APListItem
        Dim iAirport As Integer

        apItem.ICAO = sICAO
        ' listAP must be sorted with Compare_ICAO. An unknown ICAO returns False and leaves nLat
        ' and nLon unchanged.
        iAirport = listAP.BinarySearch(apItem, New listAP.APListItem.Compare_ICAO())

        If iAirport >= 0 Then
            nLat = listAP(iAirport).Latitude
            nLon = listAP(iAirport).Longitude
            Return True
        End If

        Return False

    End Function

    ''
    '' Given a start location (in radians) and a distance (in radians) in a specified
    '' direction (again, radians), return the sector at the resultant location.
    ''
    Friend Function SectorFromDistAndHeading(ByRef nLat As Double, ByRef nLon As Double, ByRef nDist As Double, _
       ByRef nHeading As Double) As UInt32

        'distance between two points
        Dim nSinLat1 As Double
        Dim nCosLat1 As Double
        Dim nSinDist As Double
        Dim nCosDist As Double
        Dim t As Double

        Dim nLatNew As Double
        Dim nLong As Double

        nSinLat1 = Math.Sin(nLat)
        nCosLat1 = Math.Cos(nLat)

        nSinDist = Math.Sin(nDist)
        nCosDist = Math.Cos(nDist)

        t = nSinLat1 * nCosDist + nCosLat1 * nSinDist * Math.Cos(nHeading)

        ' Rounding can push t just past ±1, where Asin would return NaN.
        If t > 1 Then
            t = 1
        ElseIf t < -1 Then
            t = -1
        End If
        nLatNew = Math.Asin(t)
        t = Math.Atan2(Math.Sin(nHeading) * nSinDist * nCosLat1, nCosDist - nSinLat1 * Math.Sin(nLatNew))
        ' IEEERemainder brings the longitude back into the range -π to π after the antimeridian is
        ' crossed.
        nLong = System.Math.IEEERemainder(nLon + t + Math.PI, TWO_PI) - Math.PI

        If nLong > Math.PI Then
            nLong -= TWO_PI
        ElseIf nLong < -Math.PI Then
            nLong += TWO_PI
        End If

        Return SectorFromPosition(nLatNew, nLong)
    End Function

#End Region

End Module
