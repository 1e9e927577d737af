''' <summary>
''' Steps a user takes in the program's windows, for tests that run a job through its forms: typing
''' into a box and leaving it, pressing an enabled button, waiting while the message loop runs, and
''' answering message boxes.
''' </summary>
Friend Module UiSteps

    ''' <summary>Runs the message loop until bDone holds; fails after 30 s.</summary>
    Friend Sub WaitFor(ByVal bDone As Func(Of Boolean), ByVal sWhat As String)
        Dim tEnd As DateTime = DateTime.Now.AddSeconds(30)
        Do Until bDone()
            If DateTime.Now > tEnd Then Throw New TimeoutException("Waiting for " & sWhat)
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Types s into the box (its KeyPress) and leaves it (its LostFocus).</summary>
    Friend Sub Enter(ByVal tb As Windows.Forms.TextBox, ByVal s As String)
        tb.Text = s
        Raise(tb, "OnKeyPress", New Windows.Forms.KeyPressEventArgs(s.LastOrDefault))
        Raise(tb, "OnLostFocus", EventArgs.Empty)
    End Sub

    ''' <summary>Clicks a button, which must be enabled as for a user.</summary>
    Friend Sub Press(ByVal btn As Windows.Forms.ButtonBase)
        Assert.True(btn.Enabled, btn.Name & " is disabled")
        Raise(btn, "OnClick", EventArgs.Empty)
    End Sub

    Friend Sub Raise(ByVal c As Windows.Forms.Control, ByVal sOn As String, ByVal e As EventArgs)
        GetType(Windows.Forms.Control).GetMethod(sOn, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>The text of a message box (Mono's MessageBoxForm keeps it in a private field).</summary>
    Friend Function BoxText(ByVal frm As Windows.Forms.Form) As String
        Return CStr(frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm))
    End Function

    ''' <summary>Ticks a folder in a folder tree, opened from the root drive ("/" under Mono shows as the node "") down the folder's path.</summary>
    Friend Sub CheckFolder(ByVal tree As TreeView, ByVal sFolder As String)
        Dim tvn As Windows.Forms.TreeNode = tree.tv.Nodes.Cast(Of Windows.Forms.TreeNode).Single(Function(n) n.Text = "")
        For Each sPart As String In sFolder.Split({"/"c, "\"c}, StringSplitOptions.RemoveEmptyEntries)
            tvn.Expand()
            Windows.Forms.Application.DoEvents()
            tvn = tvn.Nodes.Cast(Of Windows.Forms.TreeNode).Single(Function(n) n.Text = sPart)
        Next
        tvn.Checked = True
    End Sub

    ''' <summary>Calls a private member of a form (the code below a file dialog).</summary>
    Friend Function CallPrivate(ByVal o As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, args)
    End Function

End Module

''' <summary>
''' A form timer that answers the program's message boxes while a test runs (also inside its modal
''' dialogs): answer(text) gives the button, None closes the box. Each box text is kept in Texts.
''' Step, when given, is run on every other open form at each tick.
''' </summary>
Friend Class UiDriver
    Implements IDisposable

    Friend ReadOnly Texts As New List(Of String)
    Private ReadOnly tmr As New Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly fAnswer As Func(Of String, Windows.Forms.DialogResult)
    Private ReadOnly fStep As Action(Of Windows.Forms.Form)
    Private bInStep As Boolean
    Private exStep As Exception

    Friend Sub New(Optional ByVal answer As Func(Of String, Windows.Forms.DialogResult) = Nothing, Optional ByVal stepForm As Action(Of Windows.Forms.Form) = Nothing)
        fAnswer = answer
        fStep = stepForm
        ' Mono's WindowsFormsSynchronizationContext posts all callbacks (WebClient's among them) to one
        ' control, made on the first thread that made a control; xunit may run a later test on another
        ' thread, whose DoEvents never reaches it. The control is made again on this test's thread.
        Dim ctlPosts As New Windows.Forms.Control
        ctlPosts.CreateControl()
        GetType(Windows.Forms.WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, ctlPosts)
        AddHandler tmr.Tick, AddressOf Tick
        tmr.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim listForms As List(Of Windows.Forms.Form) = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
        ' While a box is open its form waits for it, as for a user; the step runs once it is answered.
        Dim bBoxOpen As Boolean = listForms.Any(Function(f) f.GetType.Name = "MessageBoxForm")
        For Each frm As Windows.Forms.Form In listForms
            If frm.GetType.Name = "MessageBoxForm" Then
                Dim sText As String = BoxText(frm)
                Texts.Add(sText)
                Dim result As Windows.Forms.DialogResult = If(fAnswer Is Nothing, Windows.Forms.DialogResult.None, fAnswer(sText))
                If result = Windows.Forms.DialogResult.None Then frm.Close() Else frm.DialogResult = result
            ElseIf fStep IsNot Nothing AndAlso Not bInStep AndAlso Not bBoxOpen AndAlso exStep Is Nothing Then
                bInStep = True
                Try
                    fStep(frm)
                Catch ex As Exception
                    exStep = ex
                    frm.Close()
                End Try
                bInStep = False
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Dispose()
        MessageBox_NonModal.CloseMsgBox()
        If exStep IsNot Nothing Then Throw New Exception("UI step failed", exStep)
    End Sub

End Class

''' <summary>
''' The airport tools (tree, Airport Editor edit/add, temporary airports, TTools bulk update,
''' collecting airports from the stand-in scenery, UTC offsets) and the rules they rest on: position
''' formats, great-circle distance, ICAO/IATA lookups. Each test starts from the shipped
''' AirportList.dat, ICAO-IATA.dat and Timezone.dat, and puts them back.
''' </summary>
Public Class AirportTests

    Private Shared ReadOnly DataDir As String = Path.Combine(TestHome.Repo, "tests", "Data", "airports")

    Private Shared Function SPFile(ByVal sName As String) As String
        Return Path.Combine(TestHome.SP, sName)
    End Function

    ''' <summary>The shipped airport and time-zone data, loaded as at start; no temporary airports.</summary>
    Private Shared Sub Restore()
        TestHome.Prepare()
        File.Copy(SPFile("AirportList_Base.dat"), SPFile("AirportList.dat"), True)
        File.Copy(Path.Combine(TestHome.Repo, "src", "Data", "ICAO-IATA.dat"), SPFile("ICAO-IATA.dat"), True)
        File.Copy(SPFile("Timezone_Base.dat"), SPFile("Timezone.dat"), True)
        File.Delete(SPFile("AirportList-Updates.dat"))
        File.Delete(SPFile("Airport_Temp.dat"))
        Common.listAirports_Temp.Clear()
        Common.listAP_Main.Clear()
        listAirport.GetAirportList()
        listAirport.MakeAirportIndicesLists()
        Common.listUTCOffsets.Clear()
        Utilities.ReadTextFile_List(SPFile("Timezone.dat"), Common.listUTCOffsets)
        Common.listUTCOffsets.Sort(New Utilities.AsciiCompare)
        Common.bUseIATA = False
        Common.bSuppressWarnings = False
        Common.bAbort = False
    End Sub

    Private Shared Function Record(ByVal sICAO As String) As String
        Return String.Join("|", listAirport.GetAirportData_ICAO(sICAO))
    End Function

    Private Shared Function FindNode(ByVal nodes As Windows.Forms.TreeNodeCollection, ByVal sStart As String) As Windows.Forms.TreeNode
        For Each tvn As Windows.Forms.TreeNode In nodes
            If tvn.Text.StartsWith(sStart) Then Return tvn
            Dim tvnSub As Windows.Forms.TreeNode = FindNode(tvn.Nodes, sStart)
            If tvnSub IsNot Nothing Then Return tvnSub
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Main's "Get Airport Information" (listAP.OpenGetAirportInfo) opens the tree at the
    ''' airport's city; choosing the airport opens it in the Airport Editor.
    ''' </summary>
    <Fact>
    Public Sub AirportTreeOpensTheChosenAirportInTheEditor()
        Restore()
        Dim sTreeTitle As String = "", sName As String = "", sLat As String = ""
        Using New UiDriver(, Sub(frm)
                                 Dim tree As TreeView = TryCast(frm, TreeView)
                                 Dim tvn As Windows.Forms.TreeNode = If(tree Is Nothing, Nothing, FindNode(tree.tv.Nodes, "Heathrow  (EGLL / LHR)"))
                                 If tvn IsNot Nothing Then
                                     ' As a double-click on the airport: select it and collect.
                                     sTreeTitle = tree.Text
                                     tree.tv.SelectedNode = tvn
                                     tree.GetCheckedNodes()
                                     tree.Close()
                                 End If
                                 Dim ed As AirportEditor = TryCast(frm, AirportEditor)
                                 If ed IsNot Nothing AndAlso ed.tbICAO.Text = "EGLL" AndAlso ed.tbLat.Text <> "" Then
                                     sName = ed.tbName.Text
                                     sLat = ed.tbLat.Text
                                     ed.Close()
                                 End If
                             End Sub)
            listAP.OpenGetAirportInfo(listAirport.GetAirportIndex_ICAO("EGLL"))
        End Using
        Assert.Equal("Airport Information", sTreeTitle)
        Assert.Equal("Heathrow", sName)
        Assert.Equal("51.4775*", sLat)
    End Sub

    ''' <summary>
    ''' In the Airport Editor an opened airport is edited and a new one added; "Save to
    ''' AirportList.dat" writes AirportList.dat, AirportList-Updates.dat and ICAO-IATA.dat, and the
    ''' lists the tree and lookups read are rebuilt on closing.
    ''' </summary>
    <Fact>
    Public Sub EditedAndAddedAirportsAreSavedAndReloaded()
        Restore()
        Try
            Using boxes As New UiDriver(Function(s) If(s.StartsWith("Changes have not"), Windows.Forms.DialogResult.Cancel, Windows.Forms.DialogResult.None))
                AirportEditor.listICAO = New List(Of String) From {"EGLL"}
                Using ed As New AirportEditor
                    ed.Show()
                    WaitFor(Function() ed.tbName.Text = "Heathrow", "EGLL in the editor")
                    ' "All" on an opened airport that is in the list updates none.
                    Press(ed.btnDoAll)
                    Enter(ed.tbName, "Heathrow Terminal")
                    Press(ed.btnApply)
                    ' Cancel at the unsaved-changes question keeps the editor and the applied edit.
                    ed.Close()

                    Press(ed.btnNew)
                    Enter(ed.tbICAO, "egss")
                    Enter(ed.tbIATA, "stn")
                    Enter(ed.tbName, "stansted")
                    Enter(ed.tbCity, "London")
                    Enter(ed.tbRegion, "England")
                    Enter(ed.tbCountry, "United Kingdom")
                    Enter(ed.tbLat, "N51* 53.10'")
                    Enter(ed.tbLon, "E0* 14.10'")
                    Assert.Equal("51.885*", ed.tbLat.Text)
                    Enter(ed.tbElev, "106")
                    ' A new airport may not take the ICAO of one in the list.
                    Enter(ed.tbICAO, "egll")
                    Press(ed.btnApply)
                    Enter(ed.tbICAO, "egss")
                    Press(ed.btnApply)
                    Press(ed.btnSave)
                    ' An airport below sea level opens with its elevation.
                    Enter(ed.tbICAO, "eham")
                    Press(ed.btnOpen_ICAO)
                    Assert.Equal("-3.00", ed.tbElev.Text)
                    ed.Close()
                End Using
                Assert.Equal({"0 airport(s) updated", "Airport saved/updated", "Changes have not yet been saved.  Do you wish to save them?",
                              """EGLL"" is already in the airport list.", "Airport saved/updated", "Updated airport list saved."}, boxes.Texts)
            End Using

            Dim sEGSS As String = "United Kingdom|England|London|Stansted|N51* 53.10000'|E00* 14.10000'|106.00M|*|*|EGSS|STN"
            Assert.Equal(sEGSS, Record("EGSS"))
            Assert.Equal("United Kingdom|England|London|Heathrow Terminal|N51* 28.65000'|W00* 27.68333'|25.00M|*|*|EGLL|LHR", Record("EGLL"))
            Assert.Equal(listAirport.GetAirportIndex_ICAO("EGSS"), listAirport.GetAirportIndex_IATA("STN"))
            Assert.Contains(sEGSS, File.ReadAllLines(SPFile("AirportList.dat")))
            Assert.Equal(15, File.ReadAllLines(SPFile("AirportList.dat")).Length)
            Assert.Equal(2, File.ReadAllLines(SPFile("AirportList-Updates.dat")).Length)
            Assert.Contains("EGSS,STN", File.ReadAllLines(SPFile("ICAO-IATA.dat")))
        Finally
            Restore()
        End Try
    End Sub

    ''' <summary>
    ''' FP Editor's "Confirm Temporary Airports" opens the editor on the airports kept in
    ''' Airport_Temp.dat (not in AirportList.dat); the shown data come from that file, and once
    ''' confirmed the airport leaves it.
    ''' </summary>
    <Fact>
    Public Sub TemporaryAirportsAreConfirmedIntoAirportList()
        Restore()
        Try
            ' As a loaded set with an unknown airport leaves it (listAirport.MakeTempAirport).
            File.WriteAllLines(SPFile("Airport_Temp.dat"), {"EGCC,N53* 21.22000',W02* 16.50000',257", "LSZH,N47* 27.48000',E08* 32.88000',1416"})
            listAirport.MakeAirportIndicesLists()
            listAirport.MakeAirportIndicesLists()
            Assert.Equal({"EGCC", "LSZH"}, Common.listAirports_Temp)
            ' A loaded set's unknown airport joins the list by its code.
            listAirport.MakeTempAirport(New listAP.APListItem With {.ICAO = "EGPH", .Latitude = 55.95, .Longitude = -3.37})
            Assert.Equal({"EGCC", "EGPH", "LSZH"}, Common.listAirports_Temp)
            File.WriteAllLines(SPFile("Airport_Temp.dat"), {"EGCC,N53* 21.22000',W02* 16.50000',257", "LSZH,N47* 27.48000',E08* 32.88000',1416"})
            listAirport.MakeAirportIndicesLists()

            ' Through the FP Editor's Airports menu; after Apply, Next still reaches LSZH. The boxes
            ' that the step's buttons open are answered by the other driver's timer.
            Dim bDone As Boolean = False
            Using boxes As New UiDriver(), steps As New UiDriver(stepForm:=
                Sub(frm)
                    Dim ed As AirportEditor = TryCast(frm, AirportEditor)
                    If ed Is Nothing OrElse bDone OrElse ed.tbLat.Text = "" Then Return
                    bDone = True
                    Assert.Equal("EGCC", ed.tbICAO.Text)
                    Assert.Equal("53.353667*", ed.tbLat.Text)
                    Assert.Equal("-02.275*", ed.tbLon.Text)
                    Assert.Equal("78.35", ed.tbElev.Text)
                    Enter(ed.tbIATA, "MAN")
                    Enter(ed.tbName, "Manchester Intl")
                    Enter(ed.tbCity, "Manchester")
                    Enter(ed.tbRegion, "England")
                    Enter(ed.tbCountry, "United Kingdom")
                    ed.rbFS9.Checked = True
                    Press(ed.btnApply)
                    Press(ed.btnSave)
                    Press(ed.btnNext)
                    Assert.Equal("LSZH", ed.tbICAO.Text)
                    ed.Close()
                End Sub)
                FPEditor.Open(-1)
                FPEditor.frmFPEditor.mnuAP_ConfirmTemp.PerformClick()
                FPEditor.frmFPEditor.Dispose()
                FPEditor.frmFPEditor = Nothing
                Assert.True(bDone)
                Assert.Contains("The data displayed for this airport is from external sources and may not be reliable.", boxes.Texts.Concat(steps.Texts))
            End Using

            Assert.StartsWith("United Kingdom|England|Manchester|Manchester Intl|N53* 21.22000'|W02* 16.50000'|78.35", Record("EGCC"))
            Assert.EndsWith("M|*||EGCC|MAN", Record("EGCC"))
            Assert.Equal({"LSZH,N47* 27.48000',E08* 32.88000',1416"}, File.ReadAllLines(SPFile("Airport_Temp.dat")))
        Finally
            Restore()
        End Try
    End Sub

    ''' <summary>
    ''' "Bulk Update" from a TTools airport file (ICAO,lat,lon,feet) with "Update Existing"
    ''' and "All": new airports are added; a listed one takes the file's position and elevation and
    ''' keeps its names and IATA code.
    ''' </summary>
    <Fact>
    Public Sub BulkUpdateAddsNewAirportsAndMovesListedOnes()
        Restore()
        Try
            Dim sFile As String = Path.Combine(DataDir, "Airports_TTools.txt")
            Using boxes As New UiDriver()
                AirportEditor.listICAO = New List(Of String) From {"*"}
                Using ed As New AirportEditor
                    ed.Show()
                    WaitFor(Function() ed.btnSelect.Enabled, "bulk mode")
                    ' The file chosen with "Select" (its dialog left out).
                    ed.tbAPFile.Text = sFile
                    CallPrivate(ed, "GetBulkUpdateFile", sFile)
                    Assert.Equal("EGPH", ed.tbICAO.Text)
                    ' An IATA code given to one airport is not stored for the later ones.
                    Enter(ed.tbIATA, "EDI")
                    ed.rbFS9.Checked = True
                    Press(ed.btnApply)
                    ed.chkReplace.Checked = True
                    Raise(ed.chkReplace, "OnMouseClick", New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 5, 5, 0))
                    ' Reading the file again leaves the applied airport still to be saved.
                    Assert.True(ed.btnSave.Enabled)
                    ed.rbFS9.Checked = True
                    ed.rbFSX.Checked = True
                    Press(ed.btnDoAll)
                    Press(ed.btnSave)
                    ed.Close()
                End Using
                Assert.Contains("3 airport(s) updated", boxes.Texts)
            End Using

            Assert.StartsWith("-|-|-|-|N55* 57.00000'|W03* 22.27000'|41.46", Record("EGPH"))
            Assert.StartsWith("-|-|-|-|N48* 43.55000'|E02* 22.75000'|88.71", Record("LFPO"))
            ' 83 ft are 25.30 m.
            Dim sEGLL() As String = listAirport.GetAirportData_ICAO("EGLL")
            Assert.Equal({"United Kingdom", "England", "London", "Heathrow", "N51* 28.70000'", "W00* 27.70000'"}, sEGLL.Take(6))
            Assert.StartsWith("25.30", sEGLL(6))
            Assert.Equal("LHR", sEGLL(10))
            Dim listCodes() As String = File.ReadAllLines(SPFile("ICAO-IATA.dat"))
            Assert.Contains("EGPH,EDI", listCodes)
            Assert.DoesNotContain(listCodes, Function(s) s.EndsWith(","))
        Finally
            Restore()
        End Try
    End Sub

    ''' <summary>
    ''' "Find/Collect Airports" without the provided base data scans the stand-ins' stock
    ''' airport files (FS9 AP*.bgl in region folders, FSX APX*.bgl in numbered folders) and saves
    ''' the merged list as AirportList.dat, with FS9/FSX flags and IATA codes.
    ''' </summary>
    <Fact>
    Public Sub CollectingStockSceneryBuildsAirportList()
        Restore()
        TestHome.Stubs()
        Try
            Dim listLines As List(Of String)
            Using New UiDriver()
                Using ca As New CollectAirports
                    ca.Show()
                    ca.chkUseBase.Checked = False
                    ca.chkFS9.Checked = True
                    ca.chkFSX.Checked = True
                    Press(ca.btnCollect)
                    listLines = ca.lbAirportList.Items.Cast(Of String).ToList
                    Press(ca.btnSave)
                    ca.Close()
                End Using
            End Using

            Assert.Equal({"EGCC", "EGLL", "KBOS", "KJFK", "KPVD", "LSZH"}, listLines.Select(Function(s) s.Split("|"c)(9)).OrderBy(Function(s) s, StringComparer.Ordinal))
            Assert.Contains("United Kingdom|England|Manchester|Manchester Intl|N53* 21.2200'|W02* 16.5000'|78.00M|*||EGCC|", listLines)
            Assert.Contains("United Kingdom|England|London|Heathrow|N51* 28.6500'|W00* 27.6833'|25.00M|*|*|EGLL|LHR", listLines)
            Assert.Contains("United States|NY|New York|John F Kennedy Intl|N40* 38.3833'|W73* 46.7333'|4.00M||*|KJFK|JFK", listLines)
            Assert.Contains("United States|RI|Providence|T F Green|N41* 43.5500'|W71* 25.6800'|17.00M|*|*|KPVD|", listLines)
            Assert.Equal(listLines, File.ReadAllLines(SPFile("AirportList.dat")))

            ' As the menu handler then reloads.
            listAirport.GetAirportList()
            listAirport.MakeAirportIndicesLists()
            Assert.Equal("Switzerland|Zurich|Zurich|Kloten|N47* 27.4800'|E08* 32.8800'|432.00M||*|LSZH|", Record("LSZH"))
        Finally
            Restore()
        End Try
    End Sub

    ''' <summary>
    ''' "Change Local Time Offset" for an airport's city is applied and saved to
    ''' Timezone.dat, and the local times shown for that airport move.
    ''' </summary>
    <Fact>
    Public Sub ChangedUtcOffsetIsSavedAndMovesLocalTimes()
        Restore()
        Dim nStd, nSum As Integer, bHas As Boolean
        Try
            Common.bUseLocalTime = True
            Common.bUseSummerTime = True
            listAirport.GetUTCOffset_ICAO("ORBI", nStd, nSum, bHas)
            Assert.Equal("13:00", Time_and_TimeZones.FormatTime(600, 0, nStd, nSum, 1440, False, 0, 0))

            Using boxes As New UiDriver()
                TimezoneEditor.sOpeningICAO = "ORBI"
                Using ed As New TimezoneEditor
                    ed.Show()
                    Assert.Equal("Baghdad", ed.lblCity.Text)
                    Assert.Equal("3", ed.tbStandard.Text)
                    Assert.False(ed.btnApply.Enabled)
                    Enter(ed.tbSummer, "4")
                    Press(ed.btnApply)
                    Press(ed.btnSave)
                End Using
                Assert.Equal({"Update accepted", "Updated timezone data saved."}, boxes.Texts)
            End Using

            Assert.Contains("Iraq|Baghdad|Baghdad|3|4", File.ReadAllLines(SPFile("Timezone.dat")))
            listAirport.GetUTCOffset_ICAO("ORBI", nStd, nSum, bHas)
            Assert.Equal(180, nStd)
            Assert.Equal(240, nSum)
            Assert.Equal("14:00", Time_and_TimeZones.FormatTime(600, 0, nStd, nSum, 1440, False, 0, 0))
        Finally
            Common.bUseLocalTime = False
            Common.bUseSummerTime = False
            Restore()
        End Try
    End Sub

    ''' <summary>
    ''' Local-time rows narrow from country to region to city; a country row ("-" region) serves
    ''' every region, and an airport of a country with no row has no local time.
    ''' </summary>
    <Fact>
    Public Sub LocalTimeOffsetsComeFromTheNarrowestRow()
        Restore()
        Dim sStd As String = "", sSum As String = ""
        Time_and_TimeZones.GetLocalTimeOffsets("United States", "CA", "Los Angeles", sStd, sSum)
        Assert.Equal({"-8", "-7"}, {sStd, sSum})
        Time_and_TimeZones.GetLocalTimeOffsets("France", "Ile-de-France", "Paris", sStd, sSum)
        Assert.Equal({"1", "2"}, {sStd, sSum})
        ' No summer offset: summer time is standard time.
        Time_and_TimeZones.GetLocalTimeOffsets("Iraq", "Baghdad", "Baghdad", sStd, sSum)
        Assert.Equal({"3", "3"}, {sStd, sSum})
        Time_and_TimeZones.GetLocalTimeOffsets("Switzerland", "Zurich", "Zurich", sStd, sSum)
        Assert.Equal({"", ""}, {sStd, sSum})
    End Sub

    ''' <summary>
    ''' Positions: AirportList's "N51* 28.65000'" and TTools' "W0* 27.68'" read to radians, written
    ''' back with hemisphere letters and five decimals, carried to the next degree when the minutes
    ''' round to 60; decimal degrees become the TTools form; feet in TTools files, metres in
    ''' AirportList.
    ''' </summary>
    <Fact>
    Public Sub PositionFormatsReadAndWriteAsTheListsHoldThem()
        Restore()
        Dim nRad As Double = Math.PI / 180
        Assert.Equal(51.4775 * nRad, Utilities.DDMMmmToRadians("N51* 28.65'"), 12)
        Assert.Equal(-(27.68 / 60) * nRad, Utilities.DDMMmmToRadians("W0* 27.68'"), 12)
        Assert.Equal(-33.5 * nRad, Utilities.DDMMmmToRadians("S33 30.0"), 12)
        Assert.Equal(-0.4614 * nRad, Utilities.DDMMmmToRadians("-0.4614"), 12)
        Assert.Equal("N51* 28.65000'", Utilities.RadiansToDDMMmm(51.4775 * nRad, True))
        Assert.Equal("W118* 24.48333'", Utilities.RadiansToDDMMmm(-(118 + 24.48333 / 60) * nRad, False))
        Assert.Equal("E00* 00.00000'", Utilities.RadiansToDDMMmm(0, False))
        Assert.Equal("N11* 00.00000'", Utilities.RadiansToDDMMmm(10.99999999 * nRad, True))
        Assert.Equal("51* 28.65000'", Utilities.PosToTToolsFormat("51.4775"))
        Assert.Equal("-00* 27.68400'", Utilities.PosToTToolsFormat("-0.4614"))
        Assert.Equal("N47* 27.68000'", Utilities.PosToTToolsFormat("N47 27.68"))

        ' An AirportList record to an airport item and back gives the same record.
        Dim sRecord() As String = listAirport.GetAirportData_ICAO("KLAX")
        Dim ap As listAP.APListItem = listAP.MakeAPListItemFromAirport(sRecord)
        Assert.True(ap.PositionKnown)
        Assert.Equal(-480, ap.UTCOffset_Std)
        Dim sBack() As String = listAirport.MakeAirportListItemFromAPListItem(ap)
        Assert.Equal(sRecord.Skip(2).Take(3), sBack.Skip(2).Take(3))
        Assert.Equal({"W118* 24.48333'", "39M"}, sBack.Skip(5).Take(2))

        ' A TTools airport line: feet in, metres kept, feet out.
        Dim apT As New listAP.APListItem
        Assert.True(File_Handling.APListItemFromFileLine("EHAM,N52* 18.48',E4* 45.85',-10 // Schiphol", apT, ""))
        Assert.Equal(-10 / 3.28, apT.Elevation, 9)
        Assert.Equal("EHAM,N52* 18.48000',E04* 45.85000',-10", File_Handling.APListItemToFileLine(apT))
        Assert.False(File_Handling.APListItemFromFileLine("EHAM,N52* 18.48'", apT, ""))
    End Sub

    ''' <summary>
    ''' Great-circle leg distance in NM between two airports, and the 10 NM rule by which a file's
    ''' airport position counts as moved from the AirportList one.
    ''' </summary>
    <Fact>
    Public Sub GreatCircleDistanceAndTheTenMileRule()
        Restore()
        Dim egll As listAP.APListItem = listAP.MakeAPListItemFromAirport(listAirport.GetAirportData_ICAO("EGLL"))
        Dim kjfk As listAP.APListItem = listAP.MakeAPListItemFromAirport(listAirport.GetAirportData_ICAO("KJFK"))
        Dim egkk As listAP.APListItem = listAP.MakeAPListItemFromAirport(listAirport.GetAirportData_ICAO("EGKK"))
        Assert.Equal(2989, Common.CalcDDE_Direct(egll.Latitude, egll.Longitude, kjfk.Latitude, kjfk.Longitude, 0, -1).Dist)
        Assert.Equal(2989, Common.CalcDDE_Direct(kjfk.Latitude, kjfk.Longitude, egll.Latitude, egll.Longitude, 0, -1).Dist)
        Assert.Equal(0, Common.CalcDDE_Direct(egll.Latitude, egll.Longitude, egll.Latitude, egll.Longitude, 0, -1).Dist)
        Assert.InRange(Utilities.CoarseDistance(egll.Latitude, egll.Longitude, egkk.Latitude, egkk.Longitude), 21, 24)

        ' A file position within 10 NM takes the list's names; one further away keeps the file's own
        ' data, with "-" names, and is reported.
        Dim listAPs As New List(Of listAP.APListItem)
        Dim sMsg As String = ""
        Dim apNear As New listAP.APListItem With {.ICAO = "EGLL", .Latitude = egll.Latitude + 0.0005, .Longitude = egll.Longitude, .PositionKnown = True}
        Assert.True(listAP.FinishAPItemInList(listAPs, apNear, -1, sMsg))
        Assert.Equal("Heathrow", listAPs(0).Name)
        Dim apFar As New listAP.APListItem With {.ICAO = "EGLL", .Latitude = egkk.Latitude, .Longitude = egkk.Longitude, .PositionKnown = True}
        Assert.False(listAP.FinishAPItemInList(listAPs, apFar, 0, sMsg))
        Assert.Equal("is more than 10 nm. from the position of EGLL in AirportList.dat.", sMsg)
        Assert.Equal("-", listAPs(0).Name)
    End Sub

    ''' <summary>
    ''' ICAO and IATA lookups over AirportList.dat, and how an airport is shown with "Use IATA
    ''' Airport Codes" and the "Display Airport as" name/city choices.
    ''' </summary>
    <Fact>
    Public Sub IcaoAndIataLookupsAndAirportDisplay()
        Restore()
        Try
            Dim n As Integer = listAirport.GetAirportIndex_ICAO("klax Los Angeles")
            Assert.Equal("KLAX", listAirport.GetAirportData_Index(n)(9))
            Assert.Equal(n, listAirport.GetAirportIndex_IATA("lax"))
            Assert.Equal(-1, listAirport.GetAirportIndex_IATA("KLAX"))
            Assert.Equal(-1, listAirport.GetAirportIndex_ICAO("EG"))
            Assert.Equal(-1, listAirport.GetAirportIndex_ICAO("EGCC"))
            Assert.Equal("BGW", listAirport.GetAirportIATA_ICAO("ORBI"))
            Assert.Equal("SDA", listAirport.GetAirportIATA_ICAO("ORBS"))
            Assert.Equal("-", listAirport.GetAirportData_ICAO("EGCC")(0))

            Common.bShowAP_City = True
            Common.bShowAP_Name = True
            Assert.Equal("KLAX (Los Angeles Intl)", listAirport.GetAirportDes_ICAO("KLAX", True))
            Assert.Equal("EGLL (London/Heathrow)", listAirport.GetAirportDes_ICAO("EGLL", True))
            Common.bShowAP_Name = False
            Assert.Equal("EGLL (London)", listAirport.GetAirportDes_ICAO("EGLL", True))

            Common.bUseIATA = True
            Assert.Equal("LHR", listAirport.GetAirportDes_ICAO("EGLL", False))
            Assert.Equal("*EGCC", listAirport.GetAirportDes_ICAO("EGCC", False))
            Assert.Equal("EGLL", listAirport.GetAirportICAO("LHR"))
            Assert.Equal(listAirport.GetAirportIndex_ICAO("EGLL"), listAirport.GetAirportIndex_Des("*EGLL"))
            Assert.Equal("", listAirport.GetAirportICAO("XXX"))
            Dim listAPs As New List(Of listAP.APListItem) From {listAP.MakeAPListItemFromAirport(listAirport.GetAirportData_ICAO("EGKK"))}
            Assert.Equal(0, listAP.GetAPListIndex_Des(listAPs, "LGW"))
            Assert.Equal(0, listAP.GetAPListIndex_Des(listAPs, "*EGKK"))
            Assert.Equal("LGW (London)", listAP.GetAPName_Index(listAPs, 0))
        Finally
            Common.bUseIATA = False
            Common.bShowAP_City = True
            Common.bShowAP_Name = True
        End Try
    End Sub

End Class
