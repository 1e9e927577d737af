' Builds the airport list file AirportList.dat for FS9 and FSX. For each selected sim it gathers
' airport rows, either from the pre-collected AirportList_Base.dat or by parsing the stock scenery
' BGL files, overlays user edits from AirportList-Updates.dat, and then merges in airports parsed
' from chosen add-on BGLs. Each sim's rows are kept as pipe-delimited strings in a list sorted
' with AsciiCompare, because SaveAirports finds entries by binary search in that order.
' MakeAirportList then walks the FS9 and FSX lists side by side by ICAO, joins matching airports
' into one row with a flag per sim and an IATA code, and fills the list box. There the user can
' delete rows or keep a subset before btnSave writes them out. The shared flags bError and bAbort
' are checked after each stage, so a failure or a cancel stops the remaining steps.
Imports System.IO

Public Class CollectAirports

    Private Declare Function GetInputState Lib "user32" () As Int32

    ''' <summary>
    ''' Backslash-delimited names of the stock FS9 scenery subfolders that get scanned; a folder
    ''' qualifies when its last path element is found anywhere in this string by a case-insensitive
    ''' substring search.
    ''' </summary>
    Private Const FS9_SCENERY_FOLDERS As String = "\AFRI\ASIA\AUST\EURE\EURW\NAMC\NAME\NAMW\OCEN\SAME\"

    ''' <summary>
    ''' Field positions within the per-sim intermediate rows: 0 ICAO, 1 country, 2 region, 3 city, 4
    ''' name, 5 lat, 6 lon, 7 altitude, 8 flag. MakeAirportList shifts the first eight down by one
    ''' for the output row and uses BASE_SIZE and BASE_SIZE + 1 for the ICAO and IATA slots.
    ''' </summary>
    Private Const BASE_ICAO As Integer = 0
    Private Const BASE_NAME As Integer = 4
    Private Const BASE_CITY As Integer = 3
    Private Const BASE_REGION As Integer = 2
    Private Const BASE_COUNTRY As Integer = 1
    Private Const BASE_LAT As Integer = 5
    Private Const BASE_LON As Integer = 6
    Private Const BASE_ALT As Integer = 7
    Private Const BASE_FLAG As Integer = 8
    ''' <summary>
    ''' Number of fields in an intermediate row; the output row puts the FS9 flag at BASE_SIZE - 2,
    ''' the FSX flag at BASE_SIZE - 1, the ICAO at BASE_SIZE and the IATA at BASE_SIZE + 1.
    ''' </summary>
    Private Const BASE_SIZE As Integer = 9

    ''' <summary>
    ''' Working copy of the add-on BGL paths for whichever add-on checkbox was last ticked; the
    ''' per-sim lists below keep the selections for the life of the form.
    ''' </summary>
    Private listAddons As New List(Of String)
    Private listAddons_FS9 As New List(Of String)
    Private listAddons_FSX As New List(Of String)
    Private bglAnalyze As New Process
    ''' <summary>
    ''' Running count shown in tbCount; it is reset before each sim's collection and again before
    ''' the final merge.
    ''' </summary>
    Private nAirportCount As Integer
    ''' <summary>
    ''' Intermediate rows per sim, kept in AsciiCompare order once a stage finishes, so that
    ''' SaveAirports and MakeAirportList can rely on ICAO ordering.
    ''' </summary>
    Private listAirportData_FS9 As New List(Of String)
    Private listAirportData_FSX As New List(Of String)
    Private sProgressMsg As String
    ''' <summary>
    ''' Set by any stage that fails and reset at the start of each collect; the later stages test it
    ''' together with bAbort to skip the remaining work.
    ''' </summary>
    Private bError As Boolean = False
    ''' <summary>
    ''' Indexes of the list-box rows to keep, filled through SubsetAirportList while the subset tree
    ''' is open; its first element is the sentinel -1.
    ''' </summary>
    Private listSubset As List(Of Integer)
    ''' <summary>
    ''' Sim name ("FS9" or "FSX") of the add-on checkbox being handled, read by Qualify_File when
    ''' the folder picker tests files.
    ''' </summary>
    Private sVer_Addons As String

    ''' <summary>
    ''' Shows the form modally and disposes it when closed, so each call starts with fresh lists and
    ''' remembered add-on selections are lost.
    ''' </summary>
    Public Shared Sub Open()
        Dim c1 As New CollectAirports
        c1.ShowDialog()
        c1.Dispose()
        c1 = Nothing
    End Sub

    Private Sub GetAirports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkUseBase.Checked = True
        EnableControls()
    End Sub
    ''' <summary>
    ''' Recomputes which controls are usable. A sim checkbox is usable when that sim's path is known
    ''' or when base data is used instead of scanning, and its add-on box follows it. Update needs a
    ''' ticked add-on box that has stored folders. Collect needs any of the four sim/add-on boxes to
    ''' be ticked. Delete needs a selection, and Subset and Save need a non-empty list.
    ''' </summary>
    Private Sub EnableControls()
        'Confirm there is a sim to collect from

        chkFS9.Enabled = Not (sPath_FS9 = "" AndAlso chkUseBase.Checked = False)
        chkFSX.Enabled = Not (sPath_FSX = "" AndAlso chkUseBase.Checked = False)

        chkAddons_FS9.Enabled = chkFS9.Enabled
        chkAddons_FSX.Enabled = chkFSX.Enabled

        ' Example: FS9 add-ons ticked with two stored folders enables Update even if FSX add-ons
        ' are unticked.
        chkUpdate.Enabled = (chkAddons_FS9.Checked _
                             AndAlso listAddons_FS9.Count > 0) Or (chkAddons_FSX.Checked _
                                AndAlso listAddons_FSX.Count > 0)

        btnCollect.Enabled = chkFS9.Checked Or chkAddons_FS9.Checked _
                             Or chkFSX.Checked Or chkAddons_FSX.Checked

        btnDelete.Enabled = lbAirportList.SelectedIndex <> -1

        btnSubset.Enabled = lbAirportList.Items.Count > 0
        btnSave.Enabled = btnSubset.Enabled

    End Sub
    ''' <summary>
    ''' Runs the whole pipeline: FS9 stock, then FS9 updates, then FS9 add-ons, then the same three
    ''' for FSX, and finally the merge into the list box. Each later step runs only while neither
    ''' bError nor bAbort is set.
    ''' </summary>
    Private Sub btnCollect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollect.Click

        bError = False
        bAbort = False
        lbAirportList.Items.Clear()
        ' The list box sorts its rows as whole strings, and the output rows begin with the
        ' country, so the displayed order is by country rather than the ICAO order of the merge;
        ' subset and delete indexes refer to this sorted order.
        lbAirportList.Sorted = True
        listAirportData_FS9.Clear()
        listAirportData_FSX.Clear()

        ' Xor is true only when exactly one sim is ticked; cancelling the prompt leaves without
        ' touching the cleared lists.
        If chkFS9.Checked Xor chkFSX.Checked Then If _
           MsgBox("Please confirm you want to collect data for only one of FS9 or FSX.  " & _
                     "(Doing so may cause extra warnings to be generated if you attempt to compile for the other version.)", _
                     vbOKCancel) <> vbOK Then Exit Sub

        Try

            'Collect stock airports from Base directories and Add-on airports
            tbCount.Text = ""
            ' The count restarts per sim, so tbCount shows the airports found for the sim
            ' currently being scanned.
            nAirportCount = 0
            ' Updates are applied only when the stock stage reports success, because SaveAirports
            ' in update mode needs a sorted stock list to merge into.
            If chkFS9.Checked Then
                If GetStockAirports(sPath_FS9, listAirportData_FS9, "FS9") Then _
                       GetUpdatedAirports(listAirportData_FS9, "FS9")
            End If
            ' Add-ons can be collected even when the stock box is unticked; they are then inserted
            ' into an empty list.
            If Not (bError Or bAbort) AndAlso chkAddons_FS9.Checked _
                Then GetAddonAirports(listAddons_FS9, listAirportData_FS9, "FS9")

            If Not (bError Or bAbort) Then
                tbCount.Text = ""
                nAirportCount = 0
                If chkFSX.Checked Then
                    If GetStockAirports(sPath_FSX, listAirportData_FSX, "FSX") Then _
                        GetUpdatedAirports(listAirportData_FSX, "FSX")
                End If
                If Not (bError Or bAbort) AndAlso chkAddons_FSX.Checked _
                    Then GetAddonAirports(listAddons_FSX, listAirportData_FSX, "FSX")
            End If

            ' The merge runs even when only one sim was collected, because the empty list yields
            ' the end sentinel at once.
            If Not (bError Or bAbort) Then
                lbAirportList.BeginUpdate()
                MakeAirportList()
                lbAirportList.EndUpdate()
                Beep()
            End If

            ' Called after a failure too, so the buttons reflect whatever ended up in the list
            ' box.
            EnableControls()

        Catch ex As Exception
            MsgBox("Unable to create new airport list." & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills listAirportData with the stock airports for sVer and returns False when bError or
    ''' bAbort is set. With chkUseBase ticked it loads the pre-collected file and ignores sBase.
    ''' Otherwise it scans the subfolders of sBase\Scenery for airport BGLs, appending rows that are
    ''' then sorted here.
    ''' </summary>
    Private Function GetStockAirports(ByVal sBase As String, _
                                      ByRef listAirportData As List(Of String), _
                                      ByVal sVer As String) As Boolean

        Dim listAirportData_Update As New List(Of String)
        Dim sPath As String

        'Get stock Scenery folder
        If chkUseBase.Checked Then
            GetBaseAirports(listAirportData, sVer)
        Else
            ' The scan relies on sBase having no trailing backslash.
            sPath = sBase & "\Scenery"
            If FolderExists(sPath, False) Then
                Try
                    ' Progress bar for the scan, sized with a fixed maximum.
                    NewProgressBar_1(23760, "Scanning " & sVer & " stock airports", "Scan")
                    'Parse each (base or installed) scenery folder
                    For Each sFolder As String In My.Computer.FileSystem.GetDirectories(sPath)
                        ' Checked before each folder so that a cancel stops the scan between
                        ' folders; GetAirportsInFolder also checks it between files.
                        If bAbort Then Exit For
                        Application.DoEvents()
                        'Check for FS9 scenery folders
                        If sVer.Equals("FS9", StringComparison.OrdinalIgnoreCase) Then
                            ' FS9 stock airports come from the named region folders, with files
                            ' matching AP*.bgl and all airports per file kept.
                            If FS9_SCENERY_FOLDERS.IndexOf(GetLastPathElement(sFolder), StringComparison.OrdinalIgnoreCase) >= 0 Then _
                                 GetAirportsInFolder(sFolder, listAirportData, _
                                                     "AP*.bgl", False, False, "FS9", True)
                            'Check for numbered scenery folders (FSX)
                        ElseIf IsNumeric(GetLastPathElement(sFolder)) Then
                            ' Any other version scans numerically named folders for APX*.bgl; the
                            ' rows are tagged "FSX" no matter what sVer holds.
                            GetAirportsInFolder(sFolder, listAirportData, _
                                               "APX*.bgl", False, False, "FSX", True)
                        End If
                    Next
                    ' Non-add-on rows are appended in file order by SaveAirports, so the list must
                    ' be sorted here before the update and add-on stages binary-search it.
                    listAirportData.Sort(New AsciiCompare)

                Catch ex As Exception
                    ' Any exception during the scan sets bError, which stops all later stages of
                    ' the collect.
                    MsgBox("Unable to collect " & sVer & " stock airports." _
                             & vbNewLine & ex.Message)
                    bError = True
                Finally
                    CloseProgressBar_1()
                End Try

            Else
                ' A missing Scenery folder is treated as an error, so nothing further is collected
                ' for either sim.
                MsgBox("Cannot find " & sVer & " base \Scenery folder")
                bError = True
            End If
        End If


        ' A False result keeps btnCollect from applying the user updates to this list.
        Return Not (bError Or bAbort)

    End Function

    ''' <summary>
    ''' Replaces listAirportData with the rows of AirportList_Base.dat that are flagged for sVer,
    ''' converted to the intermediate layout with flag "*". Base-file columns are 0 country, 1
    ''' region, 2 city, 3 name, 4 lat, 5 lon, 6 alt, 7 FS9 flag, 8 FSX flag and 9 ICAO. Returns
    ''' False when the file yields no lines.
    ''' </summary>
    Private Function GetBaseAirports(ByRef listAirportData As List(Of String), _
                                     ByVal sVer As String) As Boolean
        ' Load "AirportList_Base.dat" content to the listAirportData,
        ' keeping only the airports flagged for the given version


        Dim airportdata(8) As String
        Dim baseData(10) As String
        Dim nData As Integer
        Dim sICAO As String = ""

        ' ReadTextFile_List loads the file straight into listAirportData, which is then rewritten
        ' in place.
        If ReadTextFile_List(Application.StartupPath & _
                             "\AirportList_Base.dat", _
                             listAirportData) > 0 Then
            ' Walks backward so that RemoveAt never shifts a row that has not been visited yet.
            For nData = listAirportData.Count - 1 To 0 Step -1
                'Get the pre-collected data
                baseData = Split(listAirportData(nData), "|")
                'Convert to AIFP2 format
                If (sVer.Equals("FS9", StringComparison.OrdinalIgnoreCase) _
                            AndAlso baseData(7) <> "") Or _
                      (sVer.Equals("FSX", StringComparison.OrdinalIgnoreCase) _
                            AndAlso baseData(8) <> "") Then
                    ' Example: a base line "Canada|ON|Toronto|Pearson|lat|lon|173|x||CYYZ" kept
                    ' for FS9 becomes "CYYZ|Canada|ON|Toronto|Pearson|lat|lon|173|*".
                    airportdata(0) = baseData(9)
                    airportdata(BASE_NAME) = baseData(3)
                    airportdata(BASE_CITY) = baseData(2)
                    airportdata(BASE_REGION) = baseData(1)
                    airportdata(BASE_COUNTRY) = baseData(0)
                    airportdata(BASE_LAT) = baseData(4)
                    airportdata(BASE_LON) = baseData(5)
                    airportdata(BASE_ALT) = baseData(6)
                    ' The "*" marks a row that comes from stock data, as SaveAirports also does
                    ' for scanned stock rows.
                    airportdata(BASE_FLAG) = "*"
                    listAirportData(nData) = Join(airportdata, "|")
                Else
                    listAirportData.RemoveAt(nData)
                End If
            Next
            ' Sorting by ICAO is needed because the base file is ordered by its first column
            ' (country), not by ICAO.
            listAirportData.Sort(New AsciiCompare)
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Applies the user edits in AirportList-Updates.dat, whose columns match the base file, to an
    ''' already sorted stock list. Only rows with a non-empty flag for sVer are used. They are
    ''' rebuilt in the intermediate layout, with positions converted by PosToTToolsFormat, and
    ''' merged through SaveAirports in update mode. That mode replaces an existing ICAO, fills its
    ''' "-" fields, or inserts a new row in sorted position.
    ''' </summary>
    Private Function GetUpdatedAirports(ByRef listAirportData As List(Of String), _
                                    ByVal sVer As String) As Boolean

        ' Merges the user-supplied updates from "AirportList-Updates.dat" 
        '   with the previously collected data

        Dim airportdata(8) As String
        Dim userdata() As String
        Dim listUpdates As New List(Of String)
        Dim listAirportData_Update As New List(Of String)

        ' An empty or unreadable updates file leaves the list as it was and still returns success.
        If ReadTextFile_List(Application.StartupPath _
                & "\AirportList-Updates.dat", listUpdates) > 0 Then

            listAirportData_Update.Clear()
            NewProgressBar_1(listUpdates.Count, _
                                "Re-implementing user updates for " & sVer, "Update")
            'Re-add altered/added airports
            For Each sUpdate As String In listUpdates
                IncProgressBar_1(1)
                If bAbort Then Exit For
                Application.DoEvents()
                ' airportdata is reused across lines, but every field from 0 to 8 is overwritten
                ' before each Join, so no value carries over.
                userdata = Split(sUpdate, "|")
                ' Column 7 holds the FS9 flag and column 8 the FSX flag; an empty value means the
                ' edit does not apply to this sim.
                If sVer.Equals("FS9", StringComparison.OrdinalIgnoreCase) Then
                    airportdata(BASE_FLAG) = userdata(7)
                Else
                    airportdata(BASE_FLAG) = userdata(8)
                End If
                If airportdata(BASE_FLAG) <> "" Then
                    airportdata(0) = userdata(9)
                    airportdata(1) = userdata(0)
                    airportdata(2) = userdata(1)
                    airportdata(3) = userdata(2)
                    airportdata(4) = userdata(3)
                    ' Latitude and longitude go through PosToTToolsFormat, which the BGL-derived
                    ' rows do not need because FormatPos already produced them.
                    airportdata(5) = PosToTToolsFormat(userdata(4))
                    airportdata(6) = PosToTToolsFormat(userdata(5))
                    airportdata(7) = userdata(6)
                    listAirportData_Update.Add(Join(airportdata, "|"))
                End If
            Next
            ' bAddon False with bUpdate True makes SaveAirports merge by ICAO, and it does not
            ' increment the progress bar itself.
            SaveAirports(listAirportData_Update, listAirportData, False, True)
            CloseProgressBar_1()
        End If


        Return Not (bError Or bAbort)
    End Function
    ''' <summary>
    ''' Parses every add-on BGL path in listAddons with all airports kept and merges the results
    ''' into the sorted listAirportData. Update mode follows chkUpdate, and the progress bar steps
    ''' once per path.
    ''' </summary>
    Private Function GetAddonAirports(ByRef listAddons As List(Of String), _
                                      ByRef listAirportData As List(Of String), _
                                      ByVal sVer As String) As Boolean

        Dim listAirports As New List(Of String)

        'Collect add-on data
        NewProgressBar_1(listAddons.Count, "Collecting " & sVer & " add-on airports", "Addon")
        For Each sFolder As String In listAddons
            ' The entries of listAddons are BGL file paths chosen in the tree picker, and each is
            ' opened directly as a file.
            GetAirportInfo(sFolder, listAirports, True, sVer, True)
            ' Add-on rows get flag "+" unless an existing row for the same ICAO already has a
            ' flag, which is then kept.
            SaveAirports(listAirports, listAirportData, True, chkUpdate.Checked)
            If bAbort Then Exit For
            IncProgressBar_1(1)
            Application.DoEvents()
        Next
        CloseProgressBar_1()


        Return Not (bError Or bAbort)

    End Function

    ''' <summary>
    ''' Parses one BGL file and appends "ICAO|country|region|city|name|lat|lon|alt|flag|" rows to
    ''' listAirports. The first pass reads the section directory: sections of type &amp;H3 give
    ''' airport records (ICAO, position and altitude) that are stored with their packed ICAO values,
    ''' and a section of type &amp;H27 is read as the name list. The second pass walks the name
    ''' list's airport entries, matches each by packed ICAO to a stored record and fills in the four
    ''' names. Only airports present in both are output.
    ''' </summary>
    Private Function GetAirportInfo(ByVal sPath As String, _
                                    ByRef listAirports As List(Of String), _
                                    ByVal bAddon As Boolean, _
                                    ByVal sVer As String, _
                                    ByVal bGetAll As Boolean) As Boolean
        ' Build the listAirports list of the basic airport data (ICAO, name, lat, lon, region code, etc)
        '   taken from the provided BGL 
        ' If a bGetAll is false, only collect the 1st airport found and exit


        Dim header(56) As Byte
        Dim bglInfo As FileStream = Nothing
        Dim index As Integer
        Dim index_Dir As Integer
        Dim index_Sub As Integer
        Dim nDirEntries As Integer
        Dim listTempData As New List(Of String)
        Dim listTempICAO As New List(Of Integer)
        Dim nEntry As Integer
        Dim nRecords As Integer
        Dim nIdent As Integer
        Dim nAirports As Integer
        Dim nSubSections As Integer
        ' Buffers start small and are re-dimensioned to each size read from the file; ReDim
        ' without Preserve is enough because each Read refills them.
        Dim modelData(1000) As Byte
        Dim stringData_FS(1000) As Byte
        Dim bglPosMC2000(100) As Byte
        Dim subSectionData(25) As Byte
        Dim airportdata(9) As String
        Dim nSection, nSubSection, nRecord As Integer
        Dim nChr As Byte
        Dim nAirport As Integer
        Dim nAirport_Data, nAirport_Region, nAirport_City, _
            nAirport_Name As Integer
        Dim nFS_Data, nFS_Region, nFS_City, nFS_Name As Integer
        Dim nStr_Data, nStr_Region, nStr_City, nStr_Name As Integer
        Dim nIcao As Integer

        Try
            'Open the .BGL
            Dim fileStreamInfo As New FileInfo(sPath)
            ' The stream is closed in Finally even when parsing throws partway.
            bglInfo = fileStreamInfo.OpenRead()

            'Read the header
            bglInfo.Read(header, 0, 56)

            'Confirm a BGL file
            If BitConverter.ToInt16(header, 0) = &H201 AndAlso _
               BitConverter.ToInt16(header, 2) = &H1992 AndAlso _
               BitConverter.ToInt16(header, 4) = 56 Then

                'Get the # of sections
                nAirports = CInt(BitConverter.ToUInt32(header, 20))

                ' Read the section headers
                nDirEntries = nAirports * 20
                ' Each section directory entry is 20 bytes, with the type byte at +0, the
                ' subsection count at +8, the file offset of the subsection headers at +12 and
                ' their total size at +16.
                If nDirEntries > UBound(bglPosMC2000) Then
                    ReDim bglPosMC2000(nDirEntries)
                End If
                bglInfo.Read(bglPosMC2000, 0, nDirEntries)


                index_Dir = 0
                ' Zero here is the sentinel for "no name list read"; the name-list pass is skipped
                ' when it is still zero.
                stringData_FS(0) = 0

                'Read the sections of interest
                For nSection = 1 To nAirports
                    ' Only sections of these two types are examined; index_Dir still moves 20
                    ' bytes for every section.
                    If bglPosMC2000(index_Dir) = &H3 _
                        Or bglPosMC2000(index_Dir) = &H27 Then

                        'Read the subsection headers of the section
                        nDirEntries = CInt(BitConverter.ToUInt32(bglPosMC2000, _
                                                index_Dir + 16))
                        ' Subsection headers are 16 bytes each, holding the record count at +4,
                        ' the file offset at +8 and the byte size at +12.
                        If nDirEntries > UBound(subSectionData) Then
                            ReDim subSectionData(nDirEntries)
                        End If
                        bglInfo.Position = BitConverter.ToUInt32(bglPosMC2000, _
                                    index_Dir + 12)
                        bglInfo.Read(subSectionData, 0, nDirEntries)

                        'Get the size of the first subsection
                        nDirEntries = CInt(BitConverter.ToUInt32(subSectionData, 12))

                        'Set the starting file position to read from
                        bglInfo.Position = BitConverter.ToUInt32(subSectionData, 8)
                        ' index_Sub steps through the subsection headers, 16 bytes at a time.
                        index_Sub = 0

                        'Get the number of subsections
                        nSubSections = CInt(BitConverter.ToUInt32(bglPosMC2000, _
                                index_Dir + 8))

                        If bglPosMC2000(index_Dir) = &H3 Then
                            'Read each subsection
                            For nSubSection = 1 To nSubSections
                                ' Each subsection's record block is read whole into modelData
                                ' before its records are walked.
                                nDirEntries = CInt(BitConverter.ToUInt32(subSectionData, _
                                                index_Sub + 12))
                                bglInfo.Position = BitConverter.ToUInt32(subSectionData, _
                                                index_Sub + 8)
                                If nDirEntries > UBound(modelData) Then
                                    ReDim modelData(nDirEntries)
                                End If


                                bglInfo.Read(modelData, 0, nDirEntries)

                                'Extract the airport data for each record
                                index = 0
                                ' Records are walked by their own length field at +2, so record
                                ' types other than the two handled are skipped without being
                                ' parsed.
                                nRecords = CInt(BitConverter.ToUInt32(subSectionData, _
                                            index_Sub + 4))
                                For nRecord = 1 To nRecords
                                    If modelData(index) = &H3 _
                                            Or modelData(index) = &H3C Then
                                        ' For add-on files a record is taken only when the byte at
                                        ' +6 or +11 is non-zero; stock files take every matching
                                        ' record.
                                        If Not bAddon _
                                            Or modelData(index + 6) > 0 _
                                            Or modelData(index + 11) > 0 Then
                                            ' Longitude: raw * 360 / (3 * 2^28) - 180. Example:
                                            ' raw 0 gives -180, and raw 3 * 2^27 gives 0.
                                            airportdata(6) = FormatPos(BitConverter.ToInt32(modelData, _
                                                    index + 12) * (360 / (3 * 2 ^ 28)) _
                                                                        - 180, False)
                                            ' Latitude: 90 - raw * 180 / 2^29. Example: raw 2^28
                                            ' gives 90 - 90 = 0, the equator.
                                            airportdata(5) = FormatPos(90 - BitConverter.ToInt32(modelData, _
                                                index + 16) * (180 / 2 ^ 29), True)
                                            ' Altitude is stored in thousandths of a metre; raw
                                            ' 173500 gives "173.50M".
                                            airportdata(7) = Format(BitConverter.ToInt32(modelData, _
                                                index + 20) / 1000, "####0.00") & "M"
                                            ' The packed ICAO value is the unsigned 32-bit field
                                            ' at +40 shifted right by 5 bits (integer division by
                                            ' 32).
                                            airportdata(0) = ""

                                            'Build ICAO list for matching to the name list later
                                            nIdent = CInt(BitConverter.ToUInt32(modelData, _
                                                    index + 40) \ 2 ^ 5)
                                            ' A zero ICAO produces no row, so unnamed records are
                                            ' dropped.
                                            If nIdent <> 0 Then
                                                ' The packed value is kept in a list parallel to
                                                ' listTempData so that name-list entries can be
                                                ' matched by number.
                                                listTempICAO.Add(nIdent)
                                                ' Unpacks base-38 digits from least significant
                                                ' upward, prepending each character. A digit of 0
                                                ' adds nothing, 2 to 11 map to 48 to 57 ('0'-'9')
                                                ' and 12 to 37 map to 65 to 90 ('A'-'Z'). Example:
                                                ' digits 12, 13 give "AB".
                                                While nIdent > 0
                                                    nChr = nIdent Mod 38
                                                    nIdent \= 38
                                                    If nChr > 0 Then
                                                        If nChr < 12 Then
                                                            nChr += 46
                                                        Else
                                                            nChr += 53
                                                        End If
                                                        airportdata(0) = Chr(nChr) & airportdata(0)
                                                    End If
                                                End While
                                                ' The row is joined with airportdata's ten slots, so
                                                ' it has nine separators; the name fields filled
                                                ' later are still empty here.
                                                listTempData.Add(Join(airportdata, "|"))
                                            End If
                                        End If
                                    End If
                                    ' Advances by the record length stored at +2, which keeps the
                                    ' walk aligned even for skipped records.
                                    index += CInt(BitConverter.ToUInt32(modelData, index + 2))
                                Next
                                index_Sub += 16
                            Next
                        ElseIf bglPosMC2000(index_Dir) = &H27 Then
                            'Read the name list
                            nDirEntries = CInt(BitConverter.ToUInt32(subSectionData, 12))
                            bglInfo.Position = BitConverter.ToUInt32(subSectionData, 8)
                            ' The name-list section's first subsection is read whole into
                            ' stringData_FS, and all offsets below are relative to its start.
                            If nDirEntries > UBound(stringData_FS) Then
                                ReDim stringData_FS(nDirEntries)
                            End If
                            bglInfo.Read(stringData_FS, 0, nDirEntries)
                        End If
                    End If
                    ' Moves to the next 20-byte directory entry whether or not this section was
                    ' used.
                    index_Dir += 20
                Next

                ' If no name list found, don't process

                If stringData_FS(0) <> 0 Then
                    ' Offsets of the four string offset tables for country, region, city and name.
                    nFS_Data = CInt(BitConverter.ToUInt32(stringData_FS, 22))
                    nFS_Region = CInt(BitConverter.ToUInt32(stringData_FS, 26))
                    nFS_City = CInt(BitConverter.ToUInt32(stringData_FS, 30))
                    nFS_Name = CInt(BitConverter.ToUInt32(stringData_FS, 34))

                    'Store the number of entries in each name list
                    nAirport_Data = BitConverter.ToUInt16(stringData_FS, 8)
                    ' These entry counts give the length of each offset table, since each table
                    ' entry is four bytes.
                    nAirport_Region = BitConverter.ToUInt16(stringData_FS, 10)
                    nAirport_City = BitConverter.ToUInt16(stringData_FS, 12)
                    nAirport_Name = BitConverter.ToUInt16(stringData_FS, 14)

                    'Start of the strings following each offset table
                    nStr_Data = nFS_Data + (BitConverter.ToUInt16(stringData_FS, 8) * 4)
                    ' Each string block follows its offset table. Example: city table at 100 with
                    ' 5 entries gives strings starting at 120, and a city index 2 reads the offset
                    ' at 108; if that holds 14, the city string starts at 134.
                    nStr_Region = nFS_Region + (BitConverter.ToUInt16(stringData_FS, 10) * 4)
                    nStr_City = nFS_City + (BitConverter.ToUInt16(stringData_FS, 12) * 4)
                    nStr_Name = nFS_Name + (BitConverter.ToUInt16(stringData_FS, 14) * 4)

                    ' Extract airport header info for each airport
                    nAirport_Data = CInt(BitConverter.ToUInt32(stringData_FS, 38))
                    ' The airport entry count sits at +16 and the first 20-byte entry at the
                    ' offset read from +38; each entry holds the country index byte at +1, region
                    ' at +2 (shifted right by 4 bits), city at +4, name at +6 and the packed ICAO
                    ' at +8.
                    For nAirport = 1 To CInt(BitConverter.ToUInt16(stringData_FS, 16))

                        'Convert the ICAO
                        nIcao = CInt(BitConverter.ToUInt32(stringData_FS, _
                                            nAirport_Data + 8) \ 2 ^ 5)
                        'Find the matching airport record
                        For nEntry = 0 To listTempICAO.Count - 1
                            ' Linear search; when nothing matches, nEntry ends equal to Count, so
                            ' the entry is skipped below.
                            If listTempICAO(nEntry) = nIcao Then Exit For
                        Next
                        ' A name-list entry without a matching airport record is ignored, and a
                        ' record without a name entry never reaches listAirports.
                        If nEntry < listTempICAO.Count Then
                            'Extract the names of the airport
                            airportdata = Split(listTempData(nEntry), "|")
                            ' GetStringFromBytes reads up to the next zero byte from the computed
                            ' position in the name buffer.
                            GetStringFromBytes(airportdata(BASE_COUNTRY), _
                                               stringData_FS, _
                                               nStr_Data _
                                               + CInt(BitConverter.ToUInt32(stringData_FS, _
                                                nFS_Data _
                                                + (stringData_FS(nAirport_Data + 1) * 4))))
                            GetStringFromBytes(airportdata(BASE_REGION), _
                                               stringData_FS, _
                                               nStr_Region _
                                               + CInt(BitConverter.ToUInt32(stringData_FS, _
                                                nFS_Region _
                                                + ((BitConverter.ToUInt16(stringData_FS, _
                                                nAirport_Data + 2) \ 16) * 4))))
                            GetStringFromBytes(airportdata(BASE_CITY), _
                                                stringData_FS, _
                                                nStr_City _
                                                + CInt(BitConverter.ToUInt32(stringData_FS, _
                                                nFS_City _
                                                + (BitConverter.ToUInt16(stringData_FS, _
                                                nAirport_Data + 4) * 4))))
                            GetStringFromBytes(airportdata(BASE_NAME), _
                                                stringData_FS, _
                                                nStr_Name _
                                                + CInt(BitConverter.ToUInt32(stringData_FS, _
                                                nFS_Name _
                                                + (BitConverter.ToUInt16(stringData_FS, _
                                                nAirport_Data + 6) * 4))))
                            ' An empty country is marked "-" so that SaveAirports in update mode
                            ' can fill it from existing data; all four name fields use this
                            ' marker.
                            If airportdata(BASE_COUNTRY) <> "" Then
                                ' The country names are normalised only for FS9. Example: "St.
                                ' Lucia" becomes "Saint Lucia". Padding with a space lets
                                ' Substring(3) work even when the name is exactly "St.".
                                If sVer.Equals("FS9", StringComparison.OrdinalIgnoreCase) Then
                                    'Spell out an abbreviated Saint
                                    If airportdata(BASE_COUNTRY).StartsWith("St.", StringComparison.OrdinalIgnoreCase) Then _
                                         airportdata(BASE_COUNTRY) = "Saint " _
                                                    & (airportdata(BASE_COUNTRY) & " ").Substring(3).Trim
                                    'Remove a comma from a Netherlands, The
                                    If airportdata(BASE_COUNTRY).Equals("Netherlands, The", _
                                                    StringComparison.OrdinalIgnoreCase) Then _
                                                    airportdata(BASE_COUNTRY) = "Netherlands"
                                End If
                            Else
                                'Mark the country as unknown
                                airportdata(BASE_COUNTRY) = "-"
                            End If
                            If airportdata(BASE_REGION) = "" Then airportdata(BASE_REGION) = "-"
                            If airportdata(BASE_CITY) = "" Then airportdata(BASE_CITY) = "-"
                            If airportdata(BASE_NAME) = "" Then airportdata(BASE_NAME) = "-"
                            listAirports.Add(Join(airportdata, "|"))
                            ' With bGetAll False only the first matched airport is kept, which is
                            ' all Qualify_File needs to decide that a file has airports.
                            If Not bGetAll Then Exit For
                        End If
                        nAirport_Data += 20
                    Next
                End If

            End If
            ' Files whose header does not match fall through here with nothing added and no error.
            bglInfo.Close()
            bglInfo.Dispose()

        Catch ex As UnauthorizedAccessException When Not bGetAll
            ' Rethrown only for single-airport probes so that Qualify_File can report a restricted
            ' folder; full scans report it and set bError instead.
            Throw
        Catch ex As Exception
            MsgBox("Unable to extract airport data from """ & sPath & """." _
                            & vbNewLine & ex.Message)
            bError = True
        Finally
            ' Runs after the Close in Try as well; closing an already closed FileStream is
            ' allowed.
            If bglInfo IsNot Nothing Then bglInfo.Close()
        End Try

        ' bError is form-wide, so a failure in one file also makes the return False for every
        ' later file until the next collect resets it.
        Return Not (bError Or bAbort)
    End Function
    ''' <summary>
    ''' Formats decimal degrees as hemisphere, whole degrees and decimal minutes. Example: -73.5 as
    ''' longitude gives "W73* 30.0000'", and 5.25 as latitude gives "N05* 15.0000'".
    ''' </summary>
    Private Function FormatPos(ByVal nPos As Double, ByVal bLat As Boolean) As String

        Dim nMin As Double
        Dim sDir As String
        'Convert decimal degrees to degrees and minutes
        nMin = Int(nPos)

        ' The hemisphere is chosen from the sign before the value is made positive.
        If bLat Then
            If nPos < 0 Then
                sDir = "S"
            Else
                sDir = "N"
            End If
        Else
            If nPos < 0 Then
                sDir = "W"
            Else
                sDir = "E"
            End If
        End If
        nPos = Math.Abs(nPos)
        ' Taking Int after Abs truncates toward zero for negative inputs too, so -73.5 gives 73
        ' degrees and 30 minutes.
        nMin = Int(nPos)

        Return sDir & Format(nMin, "#00") & "* " & Format((nPos - nMin) * 60, "00.0000") & "'"

    End Function
    ''' <summary>
    ''' Builds sString one byte at a time, each byte mapped through Chr, up to a zero terminator;
    ''' the caller must supply a position inside the buffer that has a zero after it.
    ''' </summary>
    Private Sub GetStringFromBytes(ByRef sString As String, ByRef aByte() As Byte, ByVal iChr As Integer)
        'Extract a string from a byte array starting at position iChr
        sString = ""
        While aByte(iChr) <> 0
            sString = sString & Chr(aByte(iChr))
            iChr += 1
        End While
        sString = sString & ""
    End Sub

    ''' <summary>
    ''' Recursively finds files matching sWildCards under sFolder, keeps only those whose immediate
    ''' parent folder is named "Scenery", and parses and merges each one through GetAirportInfo and
    ''' SaveAirports. A failure ends the walk with bError set.
    ''' </summary>
    Private Function GetAirportsInFolder(ByVal sFolder As String, _
                                         ByRef listAirportData As List(Of String), _
                                         ByVal sWildCards As String, _
                                         ByVal bAddOn As Boolean, _
                                         ByVal bUpdate As Boolean, _
                                         ByVal sVer As String, _
                                         ByVal bGetAll As Boolean) As Boolean

        Dim listAirports As New List(Of String)
        Dim sParentFolder As String = ""

        Try
            'Extract headers for all airports in each folder
            For Each sPath As String In My.Computer.FileSystem.GetFiles( _
                                              sFolder, FileIO.SearchOption.SearchAllSubDirectories, _
                                              sWildCards)
                Dim n1 As String = Nothing
                Dim n2 As String = Nothing
                ' ParseFilePath is used only for the parent folder; the other two outputs are
                ' ignored.
                ParseFilePath(sPath, sParentFolder, n1, n2)
                If GetLastPathElement(sParentFolder).Equals("SCENERY", StringComparison.OrdinalIgnoreCase) Then
                    ' Cleared per file so that each SaveAirports call sees only this file's
                    ' airports.
                    listAirports.Clear()
                    GetAirportInfo(sPath, listAirports, bAddOn, sVer, bGetAll)
                    SaveAirports(listAirports, listAirportData, bAddOn, bUpdate)
                    If bAbort Then Exit For
                End If
            Next

        Catch ex As Exception
            MsgBox("Unable to consolidate airport data from """ & sFolder & """." _
                            & vbNewLine & ex.Message)
            bError = True
        End Try

        Return Not (bError Or bAbort)
    End Function
    ''' <summary>
    ''' Merges parsed rows into listAirportData. With bAddon or bUpdate set, each row is placed by
    ''' ICAO, either replacing the existing row or inserted at its sorted position, so
    ''' listAirportData must already be sorted with AsciiCompare. With both clear, rows are appended
    ''' with flag "*" and the caller sorts afterward.
    ''' </summary>
    Private Sub SaveAirports(ByRef listAirports As List(Of String), _
                             ByRef listAirportData As List(Of String), _
                             ByVal bAddon As Boolean, _
                             ByVal bUpdate As Boolean)

        Dim airportdata() As String
        Dim nPos As Integer
        Dim baseairportdata() As String
        Dim sAirport As String
        Dim sLine As String

        For Each sLine In listAirports
            airportdata = Split(sLine, "|")
            Application.DoEvents()
            ' Exit Sub during the loop leaves the remaining rows of this call unsaved.
            If bAbort Then Exit Sub

            'Confirm a detected airport
            If airportdata(BASE_COUNTRY) <> "" _
                AndAlso airportdata(BASE_LAT) <> "" Then

                ' Merged rows are flagged "+", but an existing non-empty flag wins, so a stock
                ' airport overridden by an add-on stays marked as stock.
                If bAddon Or bUpdate Then
                    'For add-ons spot in the existing data
                    airportdata(BASE_FLAG) = "+"
                    'Determine the airport position in the existing data
                    nPos = -(listAirportData.BinarySearch(airportdata(0), New AsciiCompare) + 1)
                    ' The search for the bare ICAO is not expected to hit a whole "ICAO|..." line,
                    ' so -(result + 1) is the insertion index, the first line sorting after the
                    ' ICAO. Example: a result of -4 gives 3. That line is the existing airport if
                    ' it begins with the ICAO and "|".
                    If nPos < listAirportData.Count Then
                        sAirport = listAirportData(nPos)
                        ' The "|" stops "EGLL" from matching a line for "EGLLX".
                        If sAirport.StartsWith(airportdata(0) & "|", StringComparison.OrdinalIgnoreCase) Then
                            'Found the airport
                            baseairportdata = Split(sAirport, "|")
                            ' Only update mode fills "-" name fields from the existing row; add-on
                            ' mode replaces the row as parsed.
                            If bUpdate Then
                                'Fill unknown fields from the existing data
                                If airportdata(BASE_COUNTRY) = "-" Then _
                                            airportdata(BASE_COUNTRY) = baseairportdata(BASE_COUNTRY)
                                If airportdata(BASE_REGION) = "-" Then _
                                            airportdata(BASE_REGION) = baseairportdata(BASE_REGION)
                                If airportdata(BASE_CITY) = "-" Then _
                                            airportdata(BASE_CITY) = baseairportdata(BASE_CITY)
                                If airportdata(BASE_NAME) = "-" Then _
                                            airportdata(BASE_NAME) = baseairportdata(BASE_NAME)
                            End If
                            If baseairportdata(BASE_FLAG) <> "" Then
                                'Keep the existing flag
                                airportdata(BASE_FLAG) = baseairportdata(BASE_FLAG)
                            End If
                            ' Replacing an existing airport does not change nAirportCount.
                            listAirportData(nPos) = Join(airportdata, "|")
                        Else
                            ' Inserting at the insertion index keeps the list sorted for the next
                            ' binary search.
                            listAirportData.Insert(nPos, Join(airportdata, "|"))
                            nAirportCount += 1
                        End If
                    Else
                        listAirportData.Insert(nPos, Join(airportdata, "|"))
                        nAirportCount += 1
                    End If

                Else
                    'For prime installed data, note the airport is found in base data
                    airportdata(BASE_FLAG) = "*"
                    ' Appends in scan order, so GetStockAirports must sort afterward before any
                    ' merge.
                    listAirportData.Add(Join(airportdata, "|"))
                    IncProgressBar_1(1)
                    nAirportCount += 1
                End If
                tbCount.Text = nAirportCount.ToString
            End If
        Next

    End Sub

    ''' <summary>
    ''' Merge-joins the ICAO-sorted FS9 and FSX lists into list-box rows laid out as country,
    ''' region, city, name, lat, lon, alt, FS9 flag, FSX flag, ICAO, IATA. When the ICAOs match, the
    ''' FSX fields are used with both flags. FSX-only and FS9-only airports leave the other flag
    ''' empty, except that an FS9-only flag can come from FS9Chg_AIFP.txt. IATA codes are looked up
    ''' in ICAO-IATA.dat.
    ''' </summary>
    Private Function MakeAirportList() As Boolean

        ' Eleven slots, indexes 0 to 10, to hold the ten base-file columns plus the IATA code.
        Dim line(10) As String
        Dim sLine As String
        Dim nPos As Integer
        Dim nLine1 As Integer
        Dim reader As FileIO.TextFieldParser = Nothing
        Dim listAirportExportFormat As New List(Of String)
        Dim listCountryDB As New List(Of String)
        ' Each base array holds the current row of its list; "*" in the ICAO slot marks that the
        ' list is used up.
        Dim base_FS9(BASE_SIZE - 1) As String
        Dim base_FSX(BASE_SIZE - 1) As String
        Dim sAirport, sSearch As String


        ' Sized to the total rows; a matched pair advances it by two, since both lists move on.
        NewProgressBar_1(listAirportData_FS9.Count + _
                            listAirportData_FSX.Count, _
                         "Formatting airports for ""AirportList.dat""", _
                         "Format")
        Try
            'Load FS9 database for later matching
            reader = My.Computer.FileSystem.OpenTextFieldParser( _
                                                Application.StartupPath & "\FS9Chg_AIFP.txt")
            While Not reader.EndOfData
                listAirportExportFormat.Add(reader.ReadLine())
            End While
            reader.Close()
            ' Sorted with AsciiCompare so that the "ICAO," prefix search below can use
            ' BinarySearch.
            listAirportExportFormat.Sort(New AsciiCompare)
            'Load ICAO-IATA file for later matching
            reader = My.Computer.FileSystem.OpenTextFieldParser( _
                                                Application.StartupPath & "\ICAO-IATA.dat")
            ' ICAO-IATA.dat is not sorted after loading, so its binary search relies on the file
            ' already being in AsciiCompare order.
            While Not reader.EndOfData
                listCountryDB.Add(reader.ReadLine())
            End While
            reader.Close()

            nAirportCount = 0

            ' Indexes start at -1 because GetNextBaseAirport increments before reading.
            nLine1 = -1
            Dim nLine2 As Integer = -1
            GetNextBaseAirport(nLine1, listAirportData_FS9, base_FS9)
            GetNextBaseAirport(nLine2, listAirportData_FSX, base_FSX)
            While True
                If bAbort Then Exit While
                ' The loop ends only when both lists have reached their end sentinel.
                If base_FS9(BASE_ICAO) = "*" AndAlso _
                    base_FSX(BASE_ICAO) = "*" Then
                    Exit While
                End If
                Application.DoEvents()

                'Get the common data across older/newer versions
                If base_FSX(BASE_ICAO).Equals(base_FS9(BASE_ICAO), StringComparison.OrdinalIgnoreCase) Then
                    'Sim versions match, take common fields from the newest version
                    IncProgressBar_1(2)
                    ' GetBaseData copies the fields into their output slots; the flag slots are
                    ' set separately for each case.
                    GetBaseData(base_FSX, line)
                    line(BASE_SIZE - 2) = base_FS9(BASE_FLAG)
                    line(BASE_SIZE - 1) = base_FSX(BASE_FLAG)
                    GetNextBaseAirport(nLine1, listAirportData_FS9, base_FS9)
                    GetNextBaseAirport(nLine2, listAirportData_FSX, base_FSX)

                ElseIf (String.Compare(base_FSX(BASE_ICAO) & "|", _
                                      base_FS9(BASE_ICAO) & "|") < 0 _
                    Or base_FS9(BASE_ICAO) = "*") AndAlso base_FSX(BASE_ICAO) <> "*" Then
                    'EOF for FS9 base but not FSX or FSX key data < FS9 key data, read FSX
                    IncProgressBar_1(1)
                    GetBaseData(base_FSX, line)
                    line(BASE_SIZE - 2) = ""
                    line(BASE_SIZE - 1) = base_FSX(BASE_FLAG)
                    GetNextBaseAirport(nLine2, listAirportData_FSX, base_FSX)

                ElseIf base_FS9(BASE_ICAO) <> "*" Then
                    ' FS9 base not EOF or FSX key data > FS9 key data
                    IncProgressBar_1(1)
                    GetBaseData(base_FS9, line)
                    ' An FS9-only airport starts with flag "*", which the FS9Chg_AIFP.txt lookup
                    ' below may replace.
                    line(BASE_SIZE - 2) = "*"
                    line(BASE_SIZE - 1) = ""
                    ' Advancing here is harmless before the lookup, because line already holds
                    ' this airport's ICAO.
                    GetNextBaseAirport(nLine1, listAirportData_FS9, base_FS9)
                    'Take the FS9 flag from a matching FS9Chg_AIFP.txt record, if any
                    sSearch = line(BASE_SIZE) & ","
                    ' The same insertion-index search as in SaveAirports, with "ICAO," as the key.
                    ' A matching line supplies everything after its first comma as the FS9 flag.
                    nPos = -(listAirportExportFormat.BinarySearch(sSearch, New AsciiCompare) + 1)
                    If nPos < listAirportExportFormat.Count Then
                        sAirport = listAirportExportFormat(nPos)
                        If sAirport.StartsWith(sSearch, StringComparison.OrdinalIgnoreCase) Then
                            line(BASE_SIZE - 2) = (sAirport & " ").Substring( _
                                    (sAirport & ",").IndexOf(",") + 1).Trim()
                        End If
                    End If

                End If
                ' Cleared every pass because line is reused and an airport without an IATA match
                ' must not keep the previous code.
                line(BASE_SIZE + 1) = ""
                'Add the IATA code if found
                sSearch = line(BASE_SIZE) & ","
                nPos = -(listCountryDB.BinarySearch(sSearch, New AsciiCompare) + 1)
                If nPos < listCountryDB.Count Then
                    sAirport = listCountryDB(nPos)
                    ' The text after the first comma of the matching line becomes the IATA slot.
                    If sAirport.StartsWith(sSearch, StringComparison.OrdinalIgnoreCase) Then _
                            line(BASE_SIZE + 1) = (sAirport & " ").Substring( _
                                (sAirport).IndexOf(",") + 1).Trim()
                End If
                sLine = Join(line, "|")
                ' Added to a sorted list box, so the row lands by country order, not by merge
                ' order.
                lbAirportList.Items.Add(sLine)
                nAirportCount += 1
                tbCount.Text = nAirportCount.ToString
                tbCount.Update()

            End While

        Catch ex As Exception

            MsgBox("Unable to build ""AirportList.dat""." & vbNewLine & ex.Message)
            bError = True
        Finally
            CloseProgressBar_1()
        End Try

        Return Not (bError Or bAbort)
    End Function

    ''' <summary>
    ''' Advances nBase and splits that row into base; past the end, only base(0) becomes the "*"
    ''' sentinel and the other slots keep stale values, which the merge never reads once it sees the
    ''' sentinel.
    ''' </summary>
    Private Sub GetNextBaseAirport(ByRef nBase As Integer, _
                                   ByRef listBase As List(Of String), _
                                   ByRef base() As String)

        nBase += 1
        If listBase.Count > 0 And nBase < listBase.Count Then
            base = Split(listBase(nBase), "|")
        Else
            base(0) = "*"
        End If

    End Sub

    ''' <summary>
    ''' Copies the seven data fields from intermediate positions to output positions, which are one
    ''' lower, and puts the ICAO into slot BASE_SIZE. Example: name at intermediate 4 goes to output
    ''' 3.
    ''' </summary>
    Private Sub GetBaseData(ByRef base() As String, ByRef aplist() As String)

        aplist(BASE_SIZE) = base(BASE_ICAO)
        aplist(BASE_NAME - 1) = base(BASE_NAME)
        aplist(BASE_CITY - 1) = base(BASE_CITY)
        aplist(BASE_REGION - 1) = base(BASE_REGION)
        aplist(BASE_COUNTRY - 1) = base(BASE_COUNTRY)
        aplist(BASE_LAT - 1) = base(BASE_LAT)
        aplist(BASE_LON - 1) = base(BASE_LON)
        aplist(BASE_ALT - 1) = base(BASE_ALT)

    End Sub
    ''' <summary>
    ''' Any change of sim or base-data choice empties the list box, so a later save cannot mix old
    ''' results with new settings.
    ''' </summary>
    Private Sub chkVer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFS9.CheckedChanged, chkFSX.CheckedChanged, chkUseBase.CheckedChanged
        lbAirportList.Items.Clear()
        EnableControls()

    End Sub
    ''' <summary>
    ''' Ticking an add-on box loads that sim's remembered paths, asks whether to keep them and, if
    ''' none remain, opens the tree picker with Qualify_File filtering *.bgl files. Unticking only
    ''' clears the list box.
    ''' </summary>
    Private Sub tbAddOns_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddons_FSX.CheckedChanged, chkAddons_FS9.CheckedChanged

        lbAirportList.Items.Clear()
        If DirectCast(sender, CheckBox).Checked Then
            'Load the past add-on folders
            listAddons.Clear()
            ' sVer_Addons must be set before the picker opens, because Qualify_File reads it while
            ' files are tested.
            If sender Is chkAddons_FS9 Then
                sVer_Addons = "FS9"
                listAddons.AddRange(listAddons_FS9)
            Else
                sVer_Addons = "FSX"
                listAddons.AddRange(listAddons_FSX)
            End If
            'Ask to re-use previously stored add-ons
            If listAddons.Count > 0 Then If _
                    MsgBox("Do you wish to use the previous add-on selections?", vbYesNo) _
                      = vbNo Then listAddons.Clear()

            ' Zero here means there were no stored selections or the user declined them.
            If listAddons.Count = 0 Then

                TreeView.Initialize()
                TreeView.bTree_Path = True
                TreeView.sTitle = "Choose Add-on Folders"
                TreeView.sInstructions = "Please select the folders containing the " _
                                            & sVer_Addons & " add-on airports of interest"
                TreeView.sBtnGo = "Continue"
                TreeView.bCheckboxes = True
                TreeView.bFiles = True
                ' The picker calls Qualify_File for each candidate file, using 1 for airports
                ' found, 0 for none and -1 for access denied.
                TreeView.pQualify_File = AddressOf Qualify_File
                TreeView.sFileTemplate = "*.bgl"
                TreeView.ShowTree()

                listAddons.AddRange(TreeView.listSelected)
                ' Choosing nothing unticks the box, which runs this handler again with Checked
                ' False and simply clears the list box.
                DirectCast(sender, CheckBox).Checked = (listAddons.Count > 0)
                ' The remembered list for the sim is replaced even when empty, so declining and
                ' choosing nothing forgets the old selections.
                If sender Is chkAddons_FS9 Then
                    listAddons_FS9.Clear()
                    listAddons_FS9.AddRange(listAddons)
                Else
                    listAddons_FSX.Clear()
                    listAddons_FSX.AddRange(listAddons)
                End If
            End If
        End If

        EnableControls()
    End Sub
    ''' <summary>
    ''' Probe used by the folder picker; it parses only the first airport of the file. Access denial
    ''' is passed up by GetAirportInfo in this mode and becomes -1, while other failures show a
    ''' message and return 0.
    ''' </summary>
    Private Function Qualify_File(ByRef sPath As String) As Integer
        Dim listAirports As New List(Of String)

        Try
            GetAirportInfo(sPath, listAirports, False, sVer_Addons, False)
            If listAirports.Count > 0 Then
                Return 1
            Else
                Return 0
            End If
        Catch ex As UnauthorizedAccessException
            'The current user account access level has an issue scanning a restricted folder
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Opens the airport tree, collects the indexes of checked airports through SubsetAirportList,
    ''' and then removes every unchecked row. Removal works from the end of the list box down,
    ''' between consecutive kept indexes, so the earlier indexes stay valid.
    ''' </summary>
    Private Sub btnSubset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubset.Click


        listSubset = New List(Of Integer)
        ' The -1 sentinel lets the final pass remove every row below the first kept index.
        listSubset.Add(-1) 'EOF

        TreeView.Initialize()
        TreeView.bTree_Airport = True
        TreeView.sTitle = "Airport Subset"
        TreeView.sInstructions = "Please check the countries/regions/cities/airports of interest"
        TreeView.sBtnGo = "Continue"
        TreeView.bCheckboxes = True
        TreeView.pCheckedNode_AP = AddressOf SubsetAirportList
        TreeView.pGetAirportData = AddressOf GetAirportData
        TreeView.ShowTree()

        Dim nLast As Integer
        ' A count of 1 means only the sentinel is present, so nothing was checked and the list is
        ' left unchanged.
        Dim n As Integer = listSubset.Count
        If n > 1 Then
            NewProgressBar_1(lbAirportList.Items.Count - listSubset.Count, "Removing unselected items", "Subset Airport List")
            nLast = lbAirportList.Items.Count
            n = listSubset.Count - 1
            ' Example: 6 rows with rows 1 and 4 kept gives [-1, 1, 4]. The passes remove row 5,
            ' then rows 3 and 2, then row 0, leaving rows 1 and 4. The indexes must have been
            ' added in ascending order.
            While n >= 0
                For i2 As Integer = nLast - 1 To listSubset(n) + 1 Step -1
                    lbAirportList.Items.RemoveAt(i2)
                    IncProgressBar_1(1)
                    If bAbort Then Exit For
                Next
                ' A cancel stops the removal partway, leaving the rows that were already removed
                ' gone.
                If bAbort Then Exit While
                nLast = listSubset(n)
                n -= 1
            End While
            CloseProgressBar_1()

        End If
    End Sub

    ''' <summary>
    ''' Callback that feeds list-box rows to the tree. With bNext it first advances nIndex and then
    ''' reads, and without it reads nIndex as given. Example: with 3 rows, nIndex 2 and bNext
    ''' returns False, while nIndex -1 and bNext reads row 0.
    ''' </summary>
    Private Function GetAirportData(ByRef sReturn() As String, _
                                             ByRef nIndex As Integer, _
                                             ByRef bNext As Boolean) As Boolean

        ' Returns False when the item to be read lies past the last item.
        If nIndex < lbAirportList.Items.Count - 1 OrElse (Not bNext AndAlso nIndex < lbAirportList.Items.Count) Then
            'Get the next line from the tree airport file
            If bNext Then nIndex += 1
            sReturn = Split(lbAirportList.Items(nIndex).ToString, "|")
            Return True
        End If

        Return False

    End Function

    Private Sub lbAirportList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbAirportList.SelectedIndexChanged
        EnableControls()
    End Sub
    ''' <summary>
    ''' Called by the tree for each checked airport with its list-box index; btnSubset_Click expects
    ''' these in ascending order.
    ''' </summary>
    Private Sub SubsetAirportList(ByVal nIndex As Integer)
        listSubset.Add(nIndex)
    End Sub
    ''' <summary>
    ''' After confirmation, removes the selected rows from the highest index down so that each
    ''' removal leaves the lower pending indexes unchanged.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim select_index As ListBox.SelectedIndexCollection

        If MsgBox("Please confirm all selected airports are to be deleted.", vbOKCancel) = vbOK Then

            select_index = lbAirportList.SelectedIndices
            For i2 As Integer = select_index.Count - 1 To 0 Step -1
                lbAirportList.Items.RemoveAt(select_index.Item(i2))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes every list-box row as one ASCII line to AirportList.dat, overwriting the file, but
    ''' only when BackupFile returns a non-negative result.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim sw As System.IO.StreamWriter = Nothing
        Dim sAirport As String
        Dim sPath As String = Application.StartupPath & "\AirportList.dat"

        If BackupFile(sPath) >= 0 Then
            Try
                sw = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & _
                                                               "\AirportList.dat", False, System.Text.Encoding.ASCII)
                For Each sAirport In lbAirportList.Items
                    sw.WriteLine(sAirport)
                Next
                sw.Close()
                sw.Dispose()
                ' Non-modal confirmation; the 2000 argument is passed through to MsgBox_NonModal.
                MsgBox_NonModal("""AirportList.dat"" saved.", _
                                MsgBoxStyle.OkOnly, 2000, False)
            Catch ex As Exception
                MsgBox("Unable to save ""AirportList.dat""." & vbNewLine & ex.Message)
            End Try
        End If
        EnableControls()

    End Sub
End Class
