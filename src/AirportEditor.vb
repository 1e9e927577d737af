Public Class AirportEditor
    ' The airports from a ttools file (to be used to add them to AirportList.dat).
    Public Shared listICAO As New List(Of String)

    ''' <summary>
    ''' listICAO is Shared, so a list passed here stays in effect for later dialogs. Passing Nothing
    ''' keeps the previous list.
    ''' </summary>
    Public Shared Sub Open(ByRef listICAO_ As List(Of String))
        Dim frm As AirportEditor = Nothing

        If listICAO_ IsNot Nothing Then
            ' Initialize the list of icao values for when a ttools file is processed.
            listICAO = listICAO_
        End If

        ' Display the dialog
        frm = New AIFP2.AirportEditor()
        frm.ShowDialog()

        ' Lose this.
        frm.Dispose()
        frm = Nothing
    End Sub

    Private tmrStartup As New Timer
    Private bFileChanged As Boolean = False
    Private sICAO As String
    Private sNewIATA As String
    Private sOldIATA As String
    Private sName As String
    Private sCity As String
    Private sRegion As String
    Private sCountry As String
    Private sElevM As String
    Private nLat As Double
    Private nLon As Double
    Private sFilePath As String
    Private bNew As Boolean = True
    Private bBulkEdit As Boolean = False
    Private iIndex_listICAO As Integer = -1
    Private bError As Boolean
    Private listUpdates As New List(Of String)
    Private listICAO_IATA As New List(Of String)
    Private bDoAll As Boolean = False
    Private bIATAChanged As Boolean = False
    Private fThisIATAChanged As Boolean = False
    Private nNextUp As Integer = 0 ' Index of next airport up.  -1 = end.
    Private nNextDn As Integer = -1 ' Index of next airport down.

    '/=================================================================================================================
    ' Load the airport list
    '-----------------------
    Private Sub EditAirportList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sFileUpdates As String = Application.StartupPath & "\AirportList-Updates.dat"
        ' The form is set up only if ICAO-IATA.dat has lines and the updates file is either absent
        ' or has lines.
        If Utilities.ReadTextFile_List(Application.StartupPath & "\ICAO-IATA.dat", listICAO_IATA) > 0 AndAlso _
            (Not Utilities.FileExists(sFileUpdates, False) OrElse Utilities.ReadTextFile_List(sFileUpdates, listUpdates) > 0) Then

            rbDDdd.Checked = True
            rbMeters.Checked = True
            bNew = True
            nLat = 0
            nLon = 0
            sElevM = ""
            If sLastAirportEdit_FSVer <> "" Then
                rbFS9.Checked = sLastAirportEdit_FSVer = "FS9"
                rbFSX.Checked = sLastAirportEdit_FSVer = "FSX"
            End If

            'Check/expand the record for the selected airport.
            If listICAO.Count > 0 AndAlso listICAO(0) <> "" Then
                ' The timer lets the form show before the first airport loads.
                ' LoadAirportOnStartup stops the timer, so the load runs once.
                AddHandler tmrStartup.Tick, AddressOf LoadAirportOnStartup
                tmrStartup.Interval = 100
                tmrStartup.Start()
            End If
        End If
    End Sub
    Private Sub LoadAirportOnStartup(ByVal sender As Object, ByVal e As EventArgs)
        tmrStartup.Stop()

        If listICAO.Count > 0 Then
            sICAO = listICAO(0)
            ' "*" as the first entry selects bulk mode. The list is then emptied until a file is
            ' chosen.
            bBulkEdit = sICAO = "*"

            If bBulkEdit Then
                bBulkEdit = True
                listICAO.Clear()
            Else
                nNextUp = 0
                nNextDn = -1
                iIndex_listICAO = -1
                GetNextAirport(1)
            End If
        End If
        EnableControls()
    End Sub
    '/=================================================================================================================
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Disable/Enable Controls
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub EnableControls()
        ' Apply needs an ICAO, a latitude, a longitude, an elevation and at least one simulator
        ' version.
        Dim bEnable As Boolean = Not (sICAO = "" OrElse tbLat.Text = "" OrElse tbLon.Text = "" OrElse tbElev.Text = "" OrElse _
            (rbFS9.Checked Or rbFSX.Checked) = False)

        btnApply.Enabled = bEnable
        btnSave.Enabled = bFileChanged

        bEnable = listICAO.Count > 0
        chkReplace.Enabled = bEnable

        btnNext.Enabled = bEnable AndAlso nNextUp < listICAO.Count
        btnPrevious.Enabled = bEnable AndAlso nNextDn >= 0
        btnDoAll.Enabled = bEnable AndAlso btnApply.Enabled
        lblAPFile.Enabled = bBulkEdit
        btnSelect.Enabled = bBulkEdit
        tbAPFile.Enabled = bBulkEdit
        ' The replace option is offered only in bulk mode with a non-empty list.
        chkReplace.Enabled = chkReplace.Enabled And bBulkEdit
    End Sub
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Clear Items
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub ClearItems()
        tbICAO.Text = ""
        tbName.Text = ""
        tbCity.Text = ""
        tbRegion.Text = ""
        tbCountry.Text = ""
        tbLat.Text = ""
        tbLon.Text = ""
        tbElev.Text = ""
        tbFSXRef.Text = ""

        sName = ""
        sCity = ""
        sRegion = ""
        sCountry = ""
        nLat = 0
        nLon = 0
        sElevM = ""
    End Sub
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Select file to get bulk updates
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub tbAPFile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAPFile.LostFocus
        GetBulkUpdateFile(tbAPFile.Text)
    End Sub
    ''' <summary>
    ''' This also handles tbAPFile.LostFocus. Leaving the box reads the typed file in
    ''' tbAPFile_LostFocus and also opens the file picker.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click, tbAPFile.LostFocus
        ' Select file to get list of airports to be added/updated in the main airports list.
        Dim s As String = tbAPFile.Text
        If s = "" Then s = sLastTextFile_Dir

        Dim sFile As String = Utilities.GetFileToOpen(s, False, "Airports", "txt", "")
        If sFile <> "" Then
            tbAPFile.Text = sFile
            GetBulkUpdateFile(sFile)
        End If
    End Sub
    Private Sub GetBulkUpdateFile(ByVal sFile As String)
        Dim f As New List(Of String)
        Dim s() As String

        If Utilities.ReadTextFile_List(sFile, f) > 0 Then
            listICAO.Clear()
            For Each sLine As String In f
                s = Split(sLine, ",")
                ' Each line must have exactly four comma-separated fields, with the ICAO first.
                ' One bad line empties the whole list.
                If s.GetUpperBound(0) = 3 Then
                    listICAO.Add(s(0).Trim)
                Else
                    MsgBox("This does not appear to be a valid Airport text file")
                    listICAO.Clear()
                    Exit For
                End If
            Next
        End If
        GetFirstBulkAirport()

        EnableControls()
    End Sub
    Private Sub GetFirstBulkAirport()
        If listICAO.Count > 0 Then
            nNextDn = -1
            iIndex_listICAO = -1
            ' With chkReplace checked, every file entry is visited from the first. Otherwise the
            ' first entry not yet in AirportList.dat is used.
            If chkReplace.Checked Then
                nNextUp = 0
            Else
                nNextUp = GetNextIndices(1)
            End If

            If nNextUp < listICAO.Count Then
                GetNextAirport(1)
            Else
                MsgBox("All airports in the selected file are already in AirportList.dat.")
            End If
        End If
    End Sub
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Bulk Update - Iterate through update items
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        GetNextAirport(1)
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        GetNextAirport(-1)
    End Sub

    Private Sub btnDoAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDoAll.Click
        Dim n As Integer = 0
        ' bDoAll suppresses the per-airport message boxes in GetAirport and UpdateAirportList.
        ' Only the final count is shown.
        bDoAll = True
        Dim bFS9 As Boolean = rbFS9.Checked
        Dim bFSX As Boolean = rbFSX.Checked
        GetFirstBulkAirport()
        ' No current entry (-1) is left when every entry is already in the list and not replaced.
        Do While iIndex_listICAO >= 0
            ' An airport already in the list is only passed here when chkReplace is checked.
            ' GetFirstBulkAirport and GetNextIndices skip the others, and GetAirport sets -1 for
            ' one outside bulk mode.
            Dim i As Integer = listAirport.GetAirportIndex_ICAO(listICAO(iIndex_listICAO))
            ' i = -1 if the airport is not yet in the list.
            If i = -1 Or chkReplace.Checked Then
                ' Loading an airport resets both version boxes from its data. An airport with no
                ' version data gets the versions that were checked when All was pressed, so
                ' Apply's version rule still holds.
                If rbFS9.Checked = False AndAlso rbFSX.Checked = False Then
                    rbFS9.Checked = bFS9
                    rbFSX.Checked = bFSX
                End If

                If UpdateAirportList(i) = False Then
                    ' If something went wrong don't continue.
                    Exit Do
                End If

                n = n + 1

                If nNextUp >= listICAO.Count Then
                    Exit Do
                Else
                    GetNextAirport(1)
                End If
            End If
        Loop
        MsgBox(n.ToString & " airport(s) updated")
        bDoAll = False
    End Sub
    Private Sub tb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbICAO.TextChanged, tbCity.TextChanged, tbLat.TextChanged, tbLon.TextChanged, tbElev.TextChanged, tbName.TextChanged, tbRegion.TextChanged, tbCountry.TextChanged, tbIATA.TextChanged
        EnableControls()
    End Sub

    ''' <summary>
    ''' This runs on MouseClick, not CheckedChanged. Reloading the file recomputes which entries are
    ''' skipped for the new chkReplace state.
    ''' </summary>
    Private Sub chkUpdate_CheckedChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkReplace.MouseClick
        ' Set the next update the 1st in the file that's not already in the list (if applicbale).
        GetBulkUpdateFile(tbAPFile.Text)
        EnableControls()
    End Sub

    Private Function GetNextIndices(ByVal nInc As Integer) As Integer
        ' Get the next airport from the list of selected airpports
        Dim i As Integer = iIndex_listICAO + nInc

        ' Existing airports are skipped only in bulk mode with chkReplace unchecked. Any other
        ' entry is returned at once.
        Do While i >= 0 And i < listICAO.Count
            ' If the airport is already defined in the list, look for another one
            If listAirport.GetAirportIndex_ICAO(listICAO(i)) <> -1 Then
                If Not chkReplace.Checked AndAlso bBulkEdit Then
                    i = i + nInc
                    Continue Do
                End If
            End If

            ' If it's not in the list, it will be added
            Return i
        Loop
        ' -1 means no previous entry. listICAO.Count means no next entry, which disables btnNext.
        If nInc < 0 Then
            ' If we are decremeting, use -1 if there is no previous.
            Return -1
        End If
        ' If there are no more airports, set the position to the next one after the last one.
        Return listICAO.Count
    End Function

    ''' <summary>
    ''' This moves a three-slot window of previous, current and next. Going forward, the current
    ''' entry becomes nNextDn and nNextUp becomes current. A new nNextUp is then searched.
    ''' </summary>
    Private Sub GetNextAirport(ByVal nInc As Integer)
        ' Get the next airport from the list of selected airports.
        If nInc > 0 Then
            nNextDn = iIndex_listICAO
            iIndex_listICAO = nNextUp
            nNextUp = GetNextIndices(1)
        Else
            nNextUp = iIndex_listICAO
            iIndex_listICAO = nNextDn
            nNextDn = GetNextIndices(-1)
        End If
        ' The caller must make sure the new iIndex_listICAO is a valid list position.
        GetAirport(listICAO(iIndex_listICAO), "ICAO", True)

        EnableControls()
    End Sub
    Private Function ValidateDDMMmmPos(ByVal sPos As String, ByVal bLat As Boolean) As Double
        Dim i As Integer
        Dim nDD As Double
        Dim nMM As Double
        Dim nPrefix As Integer

        sPos = sPos.Replace(",", ".")
        If sPos <> "" Then

            Dim cFirst As String = sPos.Substring(0, 1).ToUpper

            nPrefix = 1
            If "0123456789".IndexOf(cFirst) = -1 Then
                ' AndAlso binds tighter than Or, so the latitude test uses "NS-" and the longitude
                ' test uses "EW-".
                bError = bLat AndAlso "NS-".IndexOf(cFirst, StringComparison.OrdinalIgnoreCase) = -1 Or _
                    Not bLat AndAlso "EW-".IndexOf(cFirst, StringComparison.OrdinalIgnoreCase) = -1
                If "-WS".IndexOf(cFirst, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    nPrefix = -1
                End If
                sPos = sPos.Substring(1)
            End If

            If Not bError Then
                ' This reads the file form written by FormatPosForFile. Degrees are separated by
                ' "*" or a space. For "N51* 28.65000'", the result is 51 + 28.65/60 = 51.4775.
                i = sPos.IndexOf("*")
                If i = -1 Then i = sPos.IndexOf(" ")
                Dim sDD As String = sPos.Substring(0, i)
                Dim sMM As String = sPos.Substring(i + 1).Trim
                i = sMM.Length - 1
                If sMM.Chars(i) = "'" Then
                    sMM = sMM.Substring(0, i)
                End If

                nDD = Int(Val(sDD))
                nMM = Val(sMM)

                bError = Not IsNumeric(sDD) Or Not IsNumeric(sMM) Or nDD < 0 Or _
                    bLat AndAlso nDD >= 90 Or Not bLat AndAlso nDD >= 180 Or _
                    nMM < 0 Or nMM >= 60
                If Not bError Then
                    ' On error the function returns the Double default of 0.
                    ValidateDDMMmmPos = (nDD + nMM / 60) * nPrefix
                End If
            End If
        Else
            bError = True
        End If
    End Function
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Get AirportList for "sICAO"
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub GetAirport(ByVal sDes As String, ByVal sDesType As String, ByVal bMsg As Boolean)
        If sDes <> "" Then
            Dim aplist As listAP.APListItem
            Dim sFile As String
            Dim m As Integer
            Dim afile As String()
            ClearItems()

            If sDesType = "ICAO" Then
                tbIATA.Text = ""
                sICAO = sDes
                tbICAO.Text = sICAO
                m = listAirport.GetAirportIndex_ICAO(sDes.Trim)
            Else
                tbICAO.Text = ""
                sOldIATA = sDes
                tbIATA.Text = sOldIATA
                m = listAirport.GetAirportIndex_IATA(sDes.Trim)
            End If

            ' For an unknown airport, the data comes from the main AP list first. In bulk mode it
            ' then comes from the bulk file, and otherwise from Airport_Temp.dat.
            If m = -1 Then
                ' This is a new airport...  Probably getting verified from external sources...
                ' Get the airportitem from AirportList-Main... 
                ' If it's not there...  need to get it from Airports_Temp.
                aplist = listAP.GetAPListItem_ICAO(listAP_Main, sDes)
                If aplist IsNot Nothing Then
                    ' It's in the main list.
                    afile = listAirport.MakeAirportListItemFromAPListItem(aplist)
                ElseIf bBulkEdit Then
                    afile = listAirport.MakeAirportListItemFromAPFile(tbAPFile.Text, sDes)
                Else
                    ' Get the AP data directly from Airports_Temp.DAT
                    sFile = Application.StartupPath & "\Airport_Temp.dat"
                    afile = listAirport.MakeAirportListItemFromAPFile(sFile, sDes)
                End If

                ' Field 9 is the ICAO. An empty value means no source had the airport.
                If afile(9) <> "" Then
                    ' Only display it if it has an icao code
                    ' This returns true if the data is all OK...
                    If DisplayAPData(afile) And Not bDoAll Then
                        ' If the data is OK...  indicate that it's from external sources.
                        MsgBox("The data displayed for this airport is from external sources and may not be reliable.")
                    End If
                ElseIf bMsg Then
                    MsgBox("No information is available for airport """ & sDes & """.")
                End If
            Else
                ' This airport is already in ttools or has already been updated in AP_List.  
                ' Display the AP data from AP list
                DisplayAPData(listAirport.GetAirportData_Index(m))
                ' In replace mode, position and elevation from the bulk file replace those of the
                ' existing record.
                If bBulkEdit AndAlso chkReplace.Checked Then
                    afile = listAirport.MakeAirportListItemFromAPFile(tbAPFile.Text, sDes)
                    If afile(0) <> "" Then
                        nLat = ValidateDDMMmmPos(afile(4), True)
                        nLon = ValidateDDMMmmPos(afile(5), False)
                        ' The file's feet are already metres here (APListItemFromFileLine divides
                        ' by 3.28).
                        sElevM = Val(afile(6).Replace(",", ".")).ToString
                        DisplayPos()
                    End If
                Else
                    If bBulkEdit = False Then
                        ' If this update is being used, we want to keep the new iindex value to shift to the 
                        ' next vaue...  From somewhere else we want to revert back to the current.
                        iIndex_listICAO = -1
                    End If
                End If
                ' With bNew False, Apply replaces the record instead of rejecting the ICAO as a
                ' duplicate.
                bNew = False ' Set this so it will be replaced instead of added.
            End If

            EnableControls()
        Else
            MsgBox("Please enter an " & sDesType & " airport code.")
        End If
    End Sub
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Open/New ICAO entry
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub btnOpen_ICAO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen_ICAO.Click
        GetAirport(tbICAO.Text, "ICAO", True)
    End Sub

    Private Sub btnOpen_IATA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen_IATA.Click
        GetAirport(tbIATA.Text, "IATA", True)
    End Sub

    '//---------------------------------------------------------------------------------------------------------------\\
    '                      New entry: clear all fields...
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ClearItems()
        ' A new entry is checked against the list on Apply and gets no IATA code of the last one.
        bNew = True
        tbIATA.Text = ""
        sOldIATA = ""
        EnableControls()
        iIndex_listICAO = -1
    End Sub
    '/=================================================================================================================
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      DispllayAPlist(aplist())
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Function DisplayAPData(ByRef aplist() As String) As Boolean
        'Display the item "nIndes" from listAirportLIist.
        'The last two values (FSX & FS9 location codes are optional.
        If aplist.GetUpperBound(0) = 10 Then
            sICAO = aplist(9)
            tbICAO.Text = sICAO

            sOldIATA = aplist(10)
            tbIATA.Text = sOldIATA

            tbName.Text = aplist(3)
            tbCity.Text = aplist(2)
            tbRegion.Text = aplist(1)
            tbCountry.Text = aplist(0)
            ' "All" saves without Apply, so the fields Apply copies from the boxes are set here too.
            sNewIATA = aplist(10) : sName = aplist(3) : sCity = aplist(2) : sRegion = aplist(1) : sCountry = aplist(0)
            rbFS9.Checked = aplist(7) <> ""
            ' A single character is the plain FS9 flag "*", not a cross-reference code.
            If aplist(7).Length > 1 Then
                tbFSXRef.Text = aplist(7)
            Else
                tbFSXRef.Text = ""
            End If
            rbFSX.Checked = aplist(8) <> ""

            Dim i As Integer
            nLat = ValidateDDMMmmPos(aplist(4), True)
            nLon = ValidateDDMMmmPos(aplist(5), False)
            Dim sELev As String = aplist(6).Replace(",", ".")

            ' Every character except the last must be a digit or a point, or a leading minus sign for
            ' an airport below sea level. After a full For loop, i equals Length - 1, so the checks
            ' below look at the last character.
            For i = 0 To sELev.Length - 2
                bError = "0123456789.,".IndexOf(sELev.Chars(i)) = -1 AndAlso Not (i = 0 AndAlso sELev.Chars(i) = "-")
                If bError Then Exit For
            Next
            If Not bError Then
                ' The stored elevation must end in "M". For "123.45M", sElevM becomes "123.45" in
                ' metres.
                bError = Not sELev.Chars(i) = "M"
                sElevM = sELev.Substring(0, i)
            End If
            DisplayPos()
        End If
        If bError Then
            MsgBox("The data for """ & sICAO & """ appears to be corrupt.")
        End If
        Return Not bError
    End Function
    Private Sub DisplayPos()
        If sICAO <> "" Then
            tbLat.Text = FormatPos(nLat, True)
            tbLon.Text = FormatPos(nLon, False)
        Else
            tbLat.Text = ""
            tbLon.Text = ""
        End If
        tbElev.Text = FormatElev(sElevM)
    End Sub
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Format position in accordance with Radio Button options
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Function FormatPos(ByVal nDDdd As Double, ByVal bLat As Boolean) As String
        Dim nDD As Double
        Dim nMM As Double
        Dim nSS As Double
        Dim s As String

        If rbDDdd.Checked Then
            ' "*" stands for the degree sign, and EvaluatePos accepts it when reading the text
            ' back.
            s = Format(nDDdd, "#00.######") & "*"
        Else
            s = GetPosPrefix(nDDdd, bLat)
            nDDdd = Math.Abs(nDDdd)
            nDD = Int(nDDdd)
            nMM = (nDDdd - nDD) * 60
            If rbDDMM.Checked Then
                s = s & Format(nDD, "#00") & "* " & Format(nMM, "00.0000") & "'"
            Else
                nSS = Int(nMM)
                ' For 51.4775, this gives "N51* 28' 39.00""". DD:MM gives "N51* 28.6500'".
                s = s & Format(nDD, "#00") & "* " & Format(nSS, "00") & "' " & Format((nMM - nSS) * 60, "00.00") & Chr(34)
            End If
        End If
        Return s
    End Function
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Format elevation in accordance with Radio Button options
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Function FormatElev(ByVal sElev As String) As String
        If sElev <> "" Then
            sElev = sElev.Replace(",", ".")
            If rbFeet.Checked Then
                ' sElev is in metres. Feet are shown using 3.28 per metre, so 100 becomes "328.0".
                sElev = Format(Val(sElev) * 3.28, "######.0")
            Else
                sElev = Format(Val(sElev), "######.00")
            End If
        End If
        Return sElev
    End Function
    Private Function GetPosPrefix(ByRef nPos As Double, ByVal bLat As Boolean) As String
        If bLat Then
            ' Zero counts as north or east.
            If nPos < 0 Then
                Return "S"
            End If
            Return "N"
        ElseIf nPos < 0 Then
            Return "W"
        End If
        Return "E"
    End Function
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Evaluate the position in accordance with Radio Button options
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Function EvaluatePos(ByVal sPos As String, ByVal nMax As Integer, ByVal sLead As String) As Double
        Dim cPrefix As String
        Dim bLeadNeg As Boolean
        Dim j As Integer
        sPos = sPos.Replace(",", ".")
        If sPos <> "" Then

            Dim i As Integer = 0
            cPrefix = sPos.Substring(0, 1).ToUpper
            If Not IsNumeric(cPrefix) Then
                i = i + 1
            End If
            bError = True
            ' "-", "S" or "W" makes the result negative. It is applied only after a successful
            ' parse.
            bLeadNeg = cPrefix = "-" Or cPrefix = "S" Or cPrefix = "W"
            ' i = 0 means the first character is a digit. Otherwise it must be one of the allowed
            ' hemisphere letters or a sign.
            If i = 0 Or (sLead & "+-").IndexOf(cPrefix, StringComparison.OrdinalIgnoreCase) <> -1 Then

                ' Start with a string free of spaces or "-", and end with a "|" so it doesn't
                ' try to look any further along
                sPos = sPos.Substring(i).Trim & "|"

                'Get the string between the start and the next non-numeric, non-".'
                i = 0
                Dim s As String
                j = sPos.Length - 1
                Dim n As Integer = 1
                Do While i < j
                    Dim k As Integer = 0
                    Do
                        s = sPos.Chars(i + k)
                        If "0123456789.".IndexOf(s, StringComparison.OrdinalIgnoreCase) = -1 Then Exit Do
                        k = k + 1
                    Loop

                    If k = 0 Then Exit Do

                    Dim nDeg As Double = Val(sPos.Substring(i, k))
                    i = i + k

                    Select Case n
                        Case 1
                            ' It should be degrees...
                            If nDeg >= nMax Then Exit Do
                            ' Each number must be below its limit: degrees below nMax, minutes and
                            ' seconds below 60. For "N51* 28' 39""", the result is 51 + 28/60 +
                            ' 39/3600 = 51.4775.
                            EvaluatePos = nDeg
                        Case 2
                            ' It should be minutes...
                            If nDeg >= 60 Then Exit Do
                            EvaluatePos = EvaluatePos + nDeg / 60
                        Case 3
                            ' It should be seconds...
                            If nDeg >= 60 Then Exit Do
                            EvaluatePos = EvaluatePos + nDeg / 3600
                        Case Else
                            Exit Do
                    End Select

                    'end with degree, minute, or second sign
                    If "*'""".IndexOf(sPos(i)) >= 0 Then
                        ' Incriment the position to the next character.
                        i = i + 1
                    End If
                    If i >= j Then
                        ' bError becomes False only when the whole string has been consumed. Any
                        ' leftover text leaves the value rejected.
                        bError = False
                        Exit Do
                    End If

                    'Get the next numeric or alpha value.
                    k = 0
                    Do While i + k < j
                        s = sPos.Substring(i + k, 1).ToUpper
                        If "0123456789.,ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(s) >= 0 Then Exit Do
                        k = k + 1
                    Loop
                    ' Set the postion to the next character
                    i = i + k

                    ' A letter after a number stops parsing before the string is consumed, so the
                    ' position is rejected.
                    If "0123456789.,*'""".IndexOf(s) = -1 Then Exit Do

                    n = n + 1
                Loop
            End If
        Else
            bError = True
        End If
        If Not bError Then
            If bLeadNeg Then
                EvaluatePos = -EvaluatePos
            End If
        Else
            ' 1000 marks a parse failure. It is larger than any valid latitude or longitude, so
            ' callers can reject it with a range test.
            EvaluatePos = 1000
        End If
    End Function
    '//---------------------------------------------------------------------------------------------------------------\\
    '                      Apply & Save
    '\\---------------------------------------------------------------------------------------------------------------\\
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim bIATAChangeThisOne As Boolean
        Dim m As Integer
        Dim nIndex As Integer = listAirport.GetAirportIndex_ICAO(tbICAO.Text)

        ' A new airport may not reuse an ICAO already in the list. An opened airport may not
        ' change its ICAO.
        If bNew AndAlso nIndex <> -1 Then
            MsgBox("""" & sICAO & """ is already in the airport list.")
        ElseIf Not tbICAO.Text.Trim.Equals(sICAO, StringComparison.OrdinalIgnoreCase) AndAlso Not bNew Then
            MsgBox("The ICAO identifier of an airport may not be changed")
            tbICAO.Text = sICAO
        ElseIf EvaluatePos(tbLat.Text, 90, "NS") > 180 Or EvaluatePos(tbLon.Text, 180, "EW") > 180 Then
            MsgBox("One or both of ""Latitude"" and ""Longitude"" are still invalid.")
        Else
            ' Afterwards, bIATAChangeThisOne is True only when the "already in use" message was
            ' shown. In that case the airport is not saved.
            bIATAChangeThisOne = tbIATA.Text <> sOldIATA
            If bIATAChangeThisOne Then
                fThisIATAChanged = True
                If tbIATA.Text <> "" Then
                    m = listAirport.GetAirportIndex_IATA(tbIATA.Text)
                    bIATAChangeThisOne = False
                    If m <> -1 Then
                        Dim s() As String = Split(listAirportList(m), "|")
                        Dim t As String = s(9)
                        If t.Equals(sOldIATA, StringComparison.OrdinalIgnoreCase) = False Then
                            MsgBox("The entered IATA code is already in use (Airport ICAO = " & t & _
                                ").  You must delete that assignment before you can use it for this airport.")
                            bIATAChangeThisOne = True
                        End If
                    End If
                Else
                    bIATAChangeThisOne = False
                End If
            End If
            If bIATAChangeThisOne = False Then
                sICAO = tbICAO.Text.Trim.ToUpper
                sNewIATA = tbIATA.Text.Trim.ToUpper
                sName = tbName.Text.Trim
                sCity = tbCity.Text.Trim
                sRegion = tbRegion.Text.Trim
                sCountry = tbCountry.Text.Trim
                ' nIndex was found before any edits, so UpdateAirportList removes the record being
                ' replaced.
                UpdateAirportList(nIndex)
            End If
        End If
        EnableControls()
    End Sub
    Private Function UpdateAirportList(ByVal nIndex As Integer) As Boolean
        ' The record has 11 fields, indices 0 to 10: country, region, city, name, lat, lon,
        ' elevation+"M", FS9, FSX, ICAO, IATA. DisplayAPData only accepts records with exactly
        ' this count.
        Dim sAirports(10) As String ' New array of info: the main array with 2 fields added: the 3-letter alternate ID
        Dim m As Integer
        Dim s As String
        Dim sAP As String
        Dim sFS9 As String = ""
        Dim sFSX As String = ""
        Dim sLine() As String
        Try
            ' The old record is removed first, so AddToAirportList leaves one record for this
            ' ICAO.
            If nIndex <> -1 Then
                ' If the ICAO already exists, remove it so it can be updated/replaced...
                listAirportList.RemoveAt(nIndex)
            End If
            '1st three items are country, region, city...
            If sCountry <> "" Then sCountry = sCountry.Substring(0, 1).ToUpper & sCountry.Substring(1)
            If sRegion <> "" Then sRegion = sRegion.Substring(0, 1).ToUpper & sRegion.Substring(1)
            If sCity <> "" Then sCity = sCity.Substring(0, 1).ToUpper & sCity.Substring(1)
            If sName <> "" Then sName = sName.Substring(0, 1).ToUpper & sName.Substring(1)

            If rbFS9.Checked Then
                ' The FS9 field holds "*" or an FSX cross-reference code. DisplayAPData shows
                ' values longer than one character in tbFSXRef.
                sFS9 = tbFSXRef.Text.Trim
                If sFS9 = "" Then sFS9 = "*"
            End If
            If rbFSX.Checked Then
                sFSX = "*"
            End If
            ' "-" stands in for an empty text field, so no field in the "|"-joined record is
            ' blank.
            If sCountry = "" Then sCountry = "-"
            If sRegion = "" Then sRegion = "-"
            If sCity = "" Then sCity = "-"
            If sName = "" Then sName = "-"

            sAirports(9) = sICAO
            sAirports(10) = sNewIATA
            sAirports(0) = sCountry
            sAirports(1) = sRegion
            sAirports(2) = sCity
            sAirports(3) = sName
            sAirports(4) = FormatPosForFile(nLat, True)
            sAirports(5) = FormatPosForFile(nLon, False)
            sAirports(6) = sElevM & "M"
            sAirports(7) = sFS9
            sAirports(8) = sFSX

            sAP = Join(sAirports, "|")
            listAirport.AddToAirportList(sAP)
            ' If no match is found, the For leaves m = listUpdates.Count and nothing is removed.
            ' listUpdates keeps one line per ICAO, with the newest last.
            For m = 0 To listUpdates.Count - 1
                sLine = Split(listUpdates(m), "|")
                If sLine(9).Equals(sICAO, StringComparison.OrdinalIgnoreCase) Then Exit For
            Next
            If m < listUpdates.Count Then listUpdates.RemoveAt(m)
            listUpdates.Add(sAP)

            bFileChanged = True
            If fThisIATAChanged Then
                fThisIATAChanged = False ' set by Apply for this airport only
                Dim tempIndex As Integer
                bIATAChanged = True
                s = sICAO & "," & sNewIATA
                ' BinarySearch returns the bitwise complement of the insertion point when the key
                ' is not found, and -r - 1 turns that back into the index. A return of -4 gives 3.
                ' The key "EGLL," sorts just before "EGLL,LHR", so that index lands on the
                ' airport's existing mapping if it has one. This only holds while listICAO_IATA
                ' stays sorted with the same AsciiCompare.
                tempIndex = -listICAO_IATA.BinarySearch(sICAO & ",", New Utilities.AsciiCompare) - 1
                If tempIndex < listICAO_IATA.Count AndAlso listICAO_IATA(tempIndex).StartsWith(sICAO & ",", StringComparison.OrdinalIgnoreCase) Then
                    ' An emptied IATA code removes the existing mapping instead of storing
                    ' "ICAO,".
                    If sNewIATA <> "" Then
                        listICAO_IATA.Item(tempIndex) = s
                    Else
                        listICAO_IATA.RemoveAt(tempIndex)
                    End If
                ElseIf sNewIATA <> "" Then
                    ' Inserting at the search position keeps listICAO_IATA sorted, which later
                    ' BinarySearch calls depend on. An empty code is not stored.
                    listICAO_IATA.Insert(tempIndex, s)
                End If
            End If
            s = "Airport saved/updated"
            If (sCountry = "-" Or sCity = "-") And bSuppressWarnings = False Then
                s = s & " However, without a country/region/city entry, you will not be able to use local times."
            End If
            If Not bDoAll Then
                MsgBox(s)
            End If
        Catch ex As Exception
            MsgBox("Unable to update the airport list." & vbCrLf & ex.Message)
            Return False
        End Try
        Return True
    End Function
    Private Function FormatPosForFile(ByVal nPos As Double, ByVal bLat As Boolean) As String
        Dim nDeg As Double
        Dim cPrefix As String = GetPosPrefix(nPos, bLat)
        nPos = Math.Abs(nPos)
        nDeg = Int(nPos)
        ' This is the stored form that ValidateDDMMmmPos reads back. For -0.4614 longitude, it
        ' writes "W00* 27.68400'".
        Return cPrefix & Format(nDeg, "#00") & "* " & Format((nPos - nDeg) * 60, "00.00000") & "'"
    End Function
    Private Sub SaveFile()
        Dim f As List(Of String)
        Dim m As Integer
        Dim n As Integer
        ' This local sICAO hides the form field, so the loop below does not change the current
        ' airport.
        Dim sICAO As String = ""
        f = New List(Of String)
        ' AndAlso stops at the first failed write. Later files are then left untouched and no
        ' message is shown.
        If Utilities.WriteTextFile_List(Application.StartupPath & "\AirportList.dat", listAirportList) AndAlso _
           Utilities.WriteTextFile_List(Application.StartupPath & "\AirportList-Updates.dat", listUpdates) AndAlso _
           Utilities.WriteTextFile_List(Application.StartupPath & "\ICAO-IATA.dat", listICAO_IATA) Then
            If Utilities.ReadTextFile_List(Application.StartupPath & "\Airport_Temp.dat", f) > 0 Then
                ' Remove items with an entry in AirportList.dat from the list of airports to be pulled from the web.
                ' These either exist now or have already been done
                For m = listAirports_Temp.Count - 1 To 0 Step -1
                    sICAO = listAirports_Temp(m).Trim
                    If listAirport.GetAirportIndex_ICAO(sICAO) <> -1 Then
                        ' If the entry exists in AirportList.dat, remove it from the list of airports to
                        ' fetch from external sources...
                        sICAO = sICAO & ","
                        For n = f.Count - 1 To 0 Step -1
                            If f(n).StartsWith(sICAO, StringComparison.OrdinalIgnoreCase) Then
                                f.RemoveAt(n)
                                Exit For
                            End If
                        Next
                        listAirports_Temp.RemoveAt(m)
                    End If
                Next
            End If
            MsgBox("Updated airport list saved.")
            bFileChanged = False
        End If
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveFile()
        If Not bFileChanged Then MessageBox_NonModal.MsgBox_NonModal("Updates saved to ""AirportList.dat"".", 0, 2000, False)
    End Sub

    Private Sub Form_Closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel keeps the form open. Yes saves before closing.
        If btnSave.Enabled And bFileChanged Then
            Dim n As Integer = MsgBox("Changes have not yet been saved.  Do you wish to save them?", MsgBoxStyle.YesNoCancel)
            If n = MsgBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            ElseIf n = MsgBoxResult.Yes Then
                btnSave_Click(Nothing, Nothing)
            End If
        End If
        ' Reload everything...
        listAirport.GetAirportList()
        listAirport.MakeAirportIndicesLists()

    End Sub
    '/=================================================================================================================
    Private Sub rbDDdd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDDMM.CheckedChanged, rbDDdd.CheckedChanged, rbDMS.CheckedChanged, rbFeet.CheckedChanged, rbMeters.CheckedChanged
        ' The text is rebuilt from nLat, nLon and sElevM, not reparsed, so switching formats or
        ' units does not lose precision.
        DisplayPos()
        EnableControls()
    End Sub
    Private Sub tbICAO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbICAO.LostFocus
        sICAO = tbICAO.Text.ToUpper
        tbICAO.Text = sICAO
    End Sub
    Private Sub tbIATA_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIATA.LostFocus
        sNewIATA = tbIATA.Text.ToUpper
        tbIATA.Text = sNewIATA
    End Sub
    Private Sub tbLat_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLat.LostFocus
        If tbLat.Text <> "" Then
            Dim nLatTemp As Double = EvaluatePos(tbLat.Text, 90, "NS")
            ' EvaluatePos returns 1000 on error, so this test rejects bad input. A latitude of
            ' exactly 90 is also rejected.
            If nLatTemp < 90 Then
                nLat = nLatTemp
                tbLat.Text = FormatPos(nLat, True)
            Else
                MsgBox("Latitude is invalid")
            End If
        End If
    End Sub
    Private Sub tbLon_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLon.LostFocus
        If tbLon.Text <> "" Then
            Dim nLonTemp As Double = EvaluatePos(tbLon.Text, 180, "EW")
            If nLonTemp < 180 Then
                nLon = nLonTemp
                tbLon.Text = FormatPos(nLon, False)
            Else
                MsgBox("Longitude is invalid")
            End If
        End If
    End Sub
    Private Sub tbElev_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbElev.LostFocus
        If tbElev.Text <> "" Then
            Dim nElev As Double = Val(tbElev.Text.Replace(",", "."))
            If rbFeet.Checked Then
                ' Elevation is always stored in metres. For 328 feet, sElevM is "100.00".
                nElev = nElev / 3.28
            End If
            sElevM = nElev.ToString("#####.00")
            tbElev.Text = FormatElev(sElevM)
        End If
    End Sub
    Private Sub chkVer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFS9.CheckedChanged, rbFSX.CheckedChanged
        If rbFS9.Checked Then
            sLastAirportEdit_FSVer = "FS9"
        Else
            ' Unchecking FS9 records "FSX" even when neither box is checked.
            sLastAirportEdit_FSVer = "FSX"
        End If

        EnableControls()
    End Sub

End Class
