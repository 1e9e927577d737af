''' <summary>
''' The traffic-file tools of TrafficFiles.DoTrafficFiles (and the FP Editor's "Find Selected
''' Aircraft in Traffic Files"), run on traffic files the program compiles from the small sets of
''' tests/Data/traffic into a copy of the simulator stand-ins: A (FS9: B747 British Airways at 400 kts
''' against 490 in aircraft.cfg, A320 Lufthansa, B787 "Nowhere Air" not installed), B (FSX: B777
''' American, A320 Air France, B777 Air Canada used by no plan), C (FSX: one plan to ZZZZ, an airport
''' that neither AirportList.dat nor the set knows). The file tree, the aircraft pool (CollectAircraft),
''' the folder dialog and the message boxes are worked by a form timer as a user works them.
''' </summary>
Public Class TrafficFileTests

    Private Shared ReadOnly DataDir As String = Path.Combine(TestHome.Repo, "tests", "Data", "traffic")
    Private sSims As String
    Private sFileA, sFileB, sFileC As String

    ''' <summary>Stand-ins, fresh lists, target version; compiles A (FS9), B and C (FSX) into the scenery folders.</summary>
    Private Sub Start(ByVal fFSVer As Integer)
        TestHome.Prepare()
        sSims = TestHome.Stubs()
        Common.sBaseFolder_FS9 = Common.sPath_FS9
        Common.sBaseFolder_FSX = Common.sPath_FSX
        Common.bStartup = False
        Common.bAbort = False
        Common.bCompileRaw = False
        Common.bSuppressWarnings = False
        Common.listFP_Main.Clear()
        Common.listAC_Main.Clear()
        Common.listAP_Main.Clear()
        Common.listCfg.Clear()
        Common.sLastFileLoaded = ""
        With AIFP2.My.MyProject.Forms.Main_Panel
            .rbFS9.Checked = (fFSVer = Common.FSVER_FS9)
            .rbFSX.Checked = (fFSVer = Common.FSVER_FSX)
        End With
        Common.SelectFSVersion(fFSVer = Common.FSVER_FS9, fFSVer = Common.FSVER_FSX)
        sFileA = Path.Combine(sSims, "FS9", "Scenery", "World", "Scenery", "Traffic_A.bgl")
        sFileB = Path.Combine(sSims, "FSX", "Scenery", "World", "Scenery", "Traffic_B.bgl")
        sFileC = Path.Combine(sSims, "FSX", "Scenery", "World", "Scenery", "Traffic_C.bgl")
        Using New Ui()
            CompileSet("TrafficA", sFileA, Common.FSVER_FS9)
            CompileSet("TrafficB", sFileB, Common.FSVER_FSX)
            CompileSet("TrafficC", sFileC, Common.FSVER_FSX)
        End Using
        ReportLines().Clear()
    End Sub

    ''' <summary>Loads a TTools set as File_Handling reads it and compiles it with Compiler.CompileTrafficFile.</summary>
    Private Shared Sub CompileSet(ByVal sSet As String, ByVal sPath As String, ByVal fFSVer As Integer)
        Dim listPlans As New List(Of AIFP2.ListFP.FPListItem)
        Dim listAircraft As New List(Of AIFP2.listAC.ACListItem)
        Dim listAirports As New List(Of AIFP2.listAP.APListItem)
        File_Handling.LoadFile(Path.Combine(DataDir, "Flightplans_" & sSet & ".txt"), listPlans, listAircraft, listAirports)
        Assert.NotEmpty(listPlans)
        Assert.True(Compiler.CompileTrafficFile(sPath, listPlans, listAirports, listAircraft, fFSVer), sSet & " did not compile")
    End Sub

    Private Shared Function Decompile(ByVal sPath As String, ByRef listAircraft As List(Of AIFP2.listAC.ACListItem)) As List(Of String)
        Dim listFP As New List(Of AIFP2.ListFP.FPListItem)
        Dim listAP As New List(Of AIFP2.listAP.APListItem)
        listAircraft = New List(Of AIFP2.listAC.ACListItem)
        Assert.True(Compiler.DecompileTrafficBGL(sPath, listAP, listAircraft, listFP, False))
        Return listFP.Select(Function(fp) File_Handling.FPListItemToFileLine(fp, True, True)).OrderBy(Function(s) s, StringComparer.Ordinal).ToList()
    End Function

    ''' <summary>The lines of the last long report (Report.ShowReport keeps them until its window opens).</summary>
    Private Shared Function ReportLines() As List(Of String)
        Return CType(GetType(Report).GetField("listReport", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), List(Of String))
    End Function

    Private Shared Function Named(ByVal lines As IEnumerable(Of String), ByVal sFile As String) As Boolean
        Return lines.Any(Function(s) s.IndexOf(Path.GetFileName(sFile), StringComparison.OrdinalIgnoreCase) >= 0)
    End Function

    Private Shared Function Lines(ByVal sBox As String) As List(Of String)
        Return sBox.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(s) s.Trim).ToList()
    End Function

    ''' <summary>
    ''' "Validate Traffic Files" on the stand-in folder finds the three traffic files and names
    ''' the plan of C whose destination ZZZZ has no known position; A and B pass, and no file is rewritten.
    ''' </summary>
    <Fact>
    Public Sub ValidationNamesThePlanWhoseAirportIsUnknown()
        Start(Common.FSVER_FS9)
        Dim tA As DateTime = File.GetLastWriteTimeUtc(sFileA)
        Using ui As New Ui With {.Folders = {sSims}}
            TrafficFiles.DoTrafficFiles(Act.Validate, Nothing, Nothing)
            Assert.Equal(New String() {"Traffic Files Validation"}, ui.Trees.ToArray())
        End Using
        Dim listReport As List(Of String) = ReportLines()
        Dim iErrors As Integer = listReport.FindIndex(Function(s) s.StartsWith("The following validation errors"))
        Assert.True(iErrors > 0, String.Join("|", listReport))
        Dim listFiles As List(Of String) = listReport.Take(iErrors).ToList()
        Dim listErrors As List(Of String) = listReport.Skip(iErrors).ToList()
        Assert.True(Named(listFiles, sFileA) AndAlso Named(listFiles, sFileB) AndAlso Named(listFiles, sFileC))
        Assert.True(Named(listErrors, sFileC))
        Assert.False(Named(listErrors, sFileA) OrElse Named(listErrors, sFileB))
        Dim iPlan As Integer = listErrors.FindIndex(Function(s) s.Trim = "Flight Plan 1:")
        Assert.True(iPlan > 0)
        Assert.Equal("Leg 01: No data available for airport ""ZZZZ""", listErrors(iPlan + 1))
        Assert.Equal(tA, File.GetLastWriteTimeUtc(sFileA))
    End Sub

    ''' <summary>
    ''' "Validate Traffic Files" with "Eliminate unused airports and aircraft": B is recompiled in place without the B777 Air
    ''' Canada that no plan uses, and only B is reported as having held unused items.
    ''' </summary>
    <Fact>
    Public Sub ValidationWithEliminateRecompilesWithoutUnusedAircraft()
        Start(Common.FSVER_FSX)
        Dim listAircraft As List(Of AIFP2.listAC.ACListItem) = Nothing
        Dim listPlansB As List(Of String) = Decompile(sFileB, listAircraft)
        Assert.Equal(3, listAircraft.Count)
        Using New Ui With {.Folders = {Path.GetDirectoryName(sFileB)}, .Check1 = True}
            TrafficFiles.DoTrafficFiles(Act.Validate, Nothing, Nothing)
        End Using
        Assert.Equal(listPlansB, Decompile(sFileB, listAircraft))
        Assert.Equal(New String() {"AI A320 Air France", "AI B777-200 American"}, listAircraft.Select(Function(a) a.Title).OrderBy(Function(s) s).ToArray())
        Dim listReport As List(Of String) = ReportLines()
        Assert.Contains(listReport, Function(s) s.EndsWith("Traffic_B.bgl (contained unused airports/aircraft which were removed)"))
        Assert.Contains(listReport, Function(s) s.EndsWith("Traffic_C.bgl"))
    End Sub

    ''' <summary>"Find FS9 Traffic Files" lists A only: the tree offers only FS9-format files.</summary>
    <Fact>
    Public Sub FindFS9ListsOnlyTheFS9File()
        Start(Common.FSVER_FSX)
        Using ui As New Ui With {.Folders = {sSims}}
            TrafficFiles.DoTrafficFiles(Act.ListFS9Trafficfiles, Nothing, Nothing)
            Dim sBox As String = ui.Boxes.Single(Function(s) s.StartsWith("FS9 TRAFFIC FILES"))
            Assert.True(Named({sBox}, sFileA))
            Assert.False(Named({sBox}, sFileB) OrElse Named({sBox}, sFileC))
        End Using
        Assert.Equal(1, Compiler.IsTrafficFile(sFileA, True))
        Assert.Equal(0, Compiler.IsTrafficFile(sFileB, True))
        Assert.Equal(1, Compiler.IsTrafficFile(sFileB, False))
    End Sub

    ''' <summary>
    ''' "Convert FS9 Traffic Files to FSX" into a chosen folder writes Traffic_A_FSX.bgl in FSX
    ''' format that opens to the same plans and aircraft; the FS9 file stays.
    ''' </summary>
    <Fact>
    Public Sub ConversionWritesAnFSXFileWithTheSamePlans()
        Start(Common.FSVER_FS9)
        Dim sDest As String = Path.Combine(sSims, "Converted")
        Directory.CreateDirectory(sDest)
        Common.sLastTrafficFile_Dir = sDest
        Using ui As New Ui With {.Folders = {Path.GetDirectoryName(sFileA)}}
            TrafficFiles.DoTrafficFiles(Act.ConvertFS9toX, Nothing, Nothing)
            Assert.True(ui.Browsed)
            Dim sBox As String = ui.Boxes.Single(Function(s) s.StartsWith("CONVERSION REPORT"))
            Assert.True(Lines(sBox).Last(Function(s) s <> "").EndsWith("Traffic_A_FSX.bgl"), sBox)
        End Using
        Dim sOut As String = Path.Combine(sDest, "Traffic_A_FSX.bgl")
        Assert.Equal(0, Compiler.IsTrafficFile(sOut, True))
        Assert.Equal(1, Compiler.IsTrafficFile(sOut, False))
        Assert.True(File.Exists(sFileA))
        Dim listAC_In, listAC_Out As List(Of AIFP2.listAC.ACListItem)
        listAC_In = Nothing : listAC_Out = Nothing
        Assert.Equal(Decompile(sFileA, listAC_In), Decompile(sOut, listAC_Out))
        Assert.Equal(listAC_In.Select(Function(a) a.RefNo & a.Title & a.Cruise).ToArray(), listAC_Out.Select(Function(a) a.RefNo & a.Title & a.Cruise).ToArray())
    End Sub

    ''' <summary>
    ''' "Restore A/C Cruise Speeds" rewrites A with the B747's aircraft.cfg cruise speed (490, compiled
    ''' with 400) and reports the B787 that is not installed, whose speed stays.
    ''' </summary>
    <Fact>
    Public Sub RestorePutsBackTheAircraftCfgCruiseSpeed()
        Start(Common.FSVER_FS9)
        Dim listAircraft As List(Of AIFP2.listAC.ACListItem) = Nothing
        Dim listPlans As List(Of String) = Decompile(sFileA, listAircraft)
        Assert.Equal(400, listAircraft.Single(Function(a) a.Title = "AI B747-400 British Airways").Cruise)
        Using New Ui With {.Folders = {Path.GetDirectoryName(sFileA)}}
            TrafficFiles.DoTrafficFiles(Act.RestoreCruiseSpeeds, Nothing, Nothing)
        End Using
        Assert.Equal(listPlans, Decompile(sFileA, listAircraft))
        Assert.Equal(490, listAircraft.Single(Function(a) a.Title = "AI B747-400 British Airways").Cruise)
        Assert.Equal(460, listAircraft.Single(Function(a) a.Title = "AI B787-9 Nowhere Air").Cruise)
        Assert.Contains(ReportLines(), Function(s) s = "AC#3 - AI B787-9 Nowhere Air - not available on system; unable to restore cruise speed")
    End Sub

    ''' <summary>
    ''' "Identify Missing Aircraft" with the All FS9 pool checks the FS9 file A only and names the
    ''' B787, the one title of A that is not installed.
    ''' </summary>
    <Fact>
    Public Sub MissingAircraftNamesTheTitleNotInThePool()
        Start(Common.FSVER_FS9)
        Using ui As New Ui With {.Folders = {sSims}}
            Common.HandleTrafficFileFunctions(Act.MissingAircraft)
            Assert.Equal(New String() {"Identify Missing Aircraft"}, ui.Trees.ToArray())
            Dim listBox As List(Of String) = Lines(ui.Boxes.Single(Function(s) s.StartsWith("MISSING AIRCRAFT")))
            Assert.True(Named(listBox, sFileA))
            Assert.False(Named(listBox, sFileB) OrElse Named(listBox, sFileC))
            Assert.Equal(New String() {"AI B787-9 Nowhere Air"}, listBox.Where(Function(s) s.StartsWith("AI ")).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' "Identify Aircraft Not Used" with the All FS9 pool names the installed FS9 titles that no
    ''' selected file (FS9 or FSX) uses.
    ''' </summary>
    <Fact>
    Public Sub UnusedAircraftNamesPoolTitlesNoFileUses()
        Start(Common.FSVER_FS9)
        Using New Ui With {.Folders = {sSims}}
            Common.HandleTrafficFileFunctions(Act.FindUnusedAircraft)
        End Using
        Assert.Equal(New String() {"ai a319 british airways", "ai a320 british airways", "ai b737-800 american", "ai b737-800 delta", "ai b737-800 klm", "ai b747-400 lufthansa"},
                     ReportLines().OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
    End Sub

    ''' <summary>
    ''' "Check In Which Traffic Files Aircraft Used": the pool made with "Select" from the FS9
    ''' AI_A320 and AI_B747-400 folders; each file is listed with the pool titles it uses.
    ''' </summary>
    <Fact>
    Public Sub WhereUsedListsFilesWithTheirTitlesFromSelectedFolders()
        Start(Common.FSVER_FS9)
        Dim sAircraft As String = Path.Combine(sSims, "FS9", "Aircraft")
        Using ui As New Ui With {.Folders = {sSims}, .AircraftFolders = {Path.Combine(sAircraft, "AI_A320"), Path.Combine(sAircraft, "AI_B747-400")}}
            Common.HandleTrafficFileFunctions(Act.GetUsedAircraft)
            Assert.Equal(New String() {"AI A320 Air France", "AI A320 British Airways", "AI A320 Lufthansa", "AI B747-400 British Airways", "AI B747-400 Lufthansa"}, ui.Pool.ToArray())
        End Using
        Dim listReport As List(Of String) = ReportLines()
        Dim fTitles = Function(sFile As String) As List(Of String)
                          Dim i As Integer = listReport.FindIndex(Function(s) s.Trim.EndsWith(Path.GetFileName(sFile), StringComparison.OrdinalIgnoreCase))
                          Assert.True(i >= 0, sFile)
                          Return listReport.Skip(i + 1).TakeWhile(Function(s) s.StartsWith("    ")).Select(Function(s) s.Trim).OrderBy(Function(s) s).ToList()
                      End Function
        Assert.Equal(New String() {"AI A320 Lufthansa", "AI B747-400 British Airways"}, fTitles(sFileA).ToArray())
        Assert.Equal(New String() {"AI A320 Air France"}, fTitles(sFileB).ToArray())
        Assert.Equal(New String() {"AI A320 Lufthansa"}, fTitles(sFileC).ToArray())
    End Sub

    ''' <summary>
    ''' "Check If Aircraft Used in Traffic Files": with FSX the target, the A320 Air France picked
    ''' from the All FSX pool is found in B only.
    ''' </summary>
    <Fact>
    Public Sub IsUsedListsOnlyTheFileUsingThePickedAircraft()
        Start(Common.FSVER_FSX)
        Using ui As New Ui With {.Folders = {sSims}, .PickTitle = "AI A320 Air France"}
            Common.HandleTrafficFileFunctions(Act.CheckForAircraft)
            Dim sBox As String = ui.Boxes.Single(Function(s) s.StartsWith("ONE OR MORE SELECTED AIRCRAFT"))
            Assert.True(Named({sBox}, sFileB))
            Assert.False(Named({sBox}, sFileA) OrElse Named({sBox}, sFileC))
        End Using
    End Sub

    ''' <summary>
    ''' From the FP Editor's "Find Selected Aircraft in Traffic Files": A and C carry the A320
    ''' Lufthansa, B does not.
    ''' </summary>
    <Fact>
    Public Sub FindAircraftListsTheFilesWithTheTitle()
        Start(Common.FSVER_FS9)
        Using ui As New Ui With {.Folders = {sSims}}
            TrafficFiles.DoTrafficFiles(Act.Search, Nothing, "AI A320 Lufthansa")
            Dim sBox As String = ui.Boxes.Single(Function(s) s.StartsWith("AIRCRAFT IN TRAFFIC FILES"))
            Assert.True(Named({sBox}, sFileA) AndAlso Named({sBox}, sFileC))
            Assert.False(Named({sBox}, sFileB))
        End Using
    End Sub

    ''' <summary>
    ''' "Identify Aircraft that Visit" EGLL lists each title with a leg arriving there once, over
    ''' all files; the B787 (EDDF-KJFK) and B's aircraft are not listed.
    ''' </summary>
    <Fact>
    Public Sub VisitListsTheAircraftArrivingAtTheAirport()
        Start(Common.FSVER_FS9)
        Using ui As New Ui With {.Folders = {sSims}}
            Common.CheckVisit("EGLL")
            Assert.Equal(New String() {"Identify Aircraft that Visit EGLL"}, ui.Trees.ToArray())
            Dim listBox As List(Of String) = Lines(ui.Boxes.Single(Function(s) s.StartsWith("AIRCRAFT VISITING EGLL")))
            Assert.Equal(New String() {"AI A320 Lufthansa", "AI B747-400 British Airways"}, listBox.Skip(1).Where(Function(s) s <> "").ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Every traffic item of Main's and the FP Editor's menus opens its tool (the tree's title tells which
    ''' action DoTrafficFiles got); with nothing picked each ends with "No traffic files found/selected".
    ''' </summary>
    <Fact>
    Public Sub EveryTrafficMenuItemOpensItsTool()
        Start(Common.FSVER_FS9)
        Dim listTitles As New List(Of String) From {"Traffic Files Conversion", "Traffic Files Validation", "Find FS9 Traffic Files",
            "Restore A/C Cruise Speeds", "Identify Missing Aircraft", "Identify Unused Aircraft", "Identify Aircraft Used in Traffic Files",
            "Check if Aircraft Used in Traffic Files", "Identify Aircraft that Visit EGLL"}
        Dim main As Main_Panel = AIFP2.My.MyProject.Forms.Main_Panel
        Dim listMain As Windows.Forms.ToolStripMenuItem() = {main.mnuFile_Traffic_Convert, main.mnuFile_Traffic_Validate, main.mnuFile_Traffic_FindFS9,
            main.mnuFile_Traffic_Restore, main.mnuFile_Traffic_MissingACs, main.mnuFile_Traffic_UnusedACs, main.mnuFile_Traffic_WhereACUsed,
            main.mnuFile_Traffic_IsACUsed, main.mnuFile_CheckVisit}
        Common.listAC_Main.Add(New AIFP2.listAC.ACListItem With {.RefNo = 1, .Title = "AI A320 Lufthansa", .Cruise = 447})
        Using ui As New Ui()
            FPEditor.Open(-1)
            Dim fpe As FPEditor = FPEditor.frmFPEditor
            Try
                Dim listFPE As Windows.Forms.ToolStripMenuItem() = {fpe.mnuFile_Traffic_Convert, fpe.mnuFile_Traffic_Validate, fpe.mnuFile_Traffic_FindFS9,
                    fpe.mnuFile_Traffic_Restore, fpe.mnuFile_Traffic_MissingACs, fpe.mnuFile_Traffic_UnusedACs, fpe.mnuFile_Traffic_WhereACUsed,
                    fpe.mnuFile_Traffic_IsACUsed, fpe.mnuFile_CheckVisit, fpe.mnuAC_FindACInTraffic}
                fpe.cbAC.SelectedIndex = 0
                For Each mnu As Windows.Forms.ToolStripMenuItem In listMain.Concat(listFPE)
                    main.tbCheckVisit.Text = "EGLL"
                    fpe.tbCheckVisit.Text = "EGLL"
                    ui.Boxes.Clear()
                    mnu.PerformClick()
                    Assert.Contains("No traffic files found/selected", ui.Boxes)
                Next
                Assert.Equal(listTitles.Concat(listTitles).Concat({"Scan for Selected Aircraft"}).ToArray(), ui.Trees.ToArray())
            Finally
                ' Nothing was edited: the editor closes without the unsaved-changes question.
                Common.bFPListChanged = False
                Common.bACListChanged = False
                Common.bLGListChanged = False
                fpe.Close()
                fpe.Dispose()
                FPEditor.frmFPEditor = Nothing
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A form timer that works the program's dialogs while a test runs: the traffic-file tree (the
    ''' Folders are checked, as by a user, after expanding the tree from the root drive down to them,
    ''' then Go; none closes it), "Select Aircraft Folders", the aircraft pool (Select when
    ''' AircraftFolders is given; PickTitle alone or Use All), the folder dialog (OK), message boxes
    ''' (kept in Boxes and closed) and long reports (closed).
    ''' </summary>
    Private Class Ui
        Implements IDisposable

        Friend Folders As String() = {}
        Friend AircraftFolders As String() = Nothing
        Friend PickTitle As String = Nothing
        Friend Check1 As Boolean = False
        Friend ReadOnly Boxes As New List(Of String)
        Friend ReadOnly Trees As New List(Of String)
        Friend Pool As New List(Of String)
        Friend Browsed As Boolean = False
        Private ReadOnly tmr As New Windows.Forms.Timer With {.Interval = 50}
        Private ReadOnly listDone As New HashSet(Of Windows.Forms.Form)
        Private exStep As Exception
        Private ReadOnly tEnd As DateTime = DateTime.Now.AddMinutes(2)

        Friend Sub New()
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
        End Sub

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
            ' A window no step answers would hold the test: after two minutes every window is closed.
            If DateTime.Now > tEnd Then
                If exStep Is Nothing Then exStep = New TimeoutException("Windows left open: " & String.Join(", ", Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Select(Function(f) f.Text)))
                For Each frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                    If frm.Modal OrElse frm.GetType.Name = "MessageBoxForm" Then frm.Close()
                Next
                Return
            End If
            For Each frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                If listDone.Contains(frm) OrElse Not frm.Visible Then Continue For
                If frm.GetType.Name = "MessageBoxForm" Then
                    listDone.Add(frm)
                    Boxes.Add(BoxText(frm))
                    frm.Close()
                ElseIf TypeOf frm Is MessageBox_NonModal Then
                    listDone.Add(frm)
                    Boxes.Add(frm.Controls.OfType(Of Windows.Forms.Label).First().Text)
                ElseIf TypeOf frm Is Report Then
                    listDone.Add(frm)
                    frm.Close()
                ElseIf TypeOf frm Is TreeView Then
                    listDone.Add(frm)
                    RunStep(frm, Sub() Pick(DirectCast(frm, TreeView)))
                ElseIf TypeOf frm Is CollectAircraft AndAlso DirectCast(frm, CollectAircraft).lbAC.Items.Count > 0 Then
                    listDone.Add(frm)
                    RunStep(frm, Sub() Collect(DirectCast(frm, CollectAircraft)))
                ElseIf frm.Text = "Browse For Folder" Then
                    listDone.Add(frm)
                    Browsed = True
                    RunStep(frm, Sub() FindButton(frm, "OK").PerformClick())
                End If
            Next
        End Sub

        ''' <summary>Runs a step from the message loop (not inside the tick), so the step may open modal windows.</summary>
        Private Sub RunStep(ByVal frm As Windows.Forms.Form, ByVal stepForm As Action)
            frm.BeginInvoke(Sub()
                                Try
                                    stepForm()
                                Catch ex As Exception
                                    If exStep Is Nothing Then exStep = ex
                                    frm.Close()
                                End Try
                            End Sub)
        End Sub

        Private Shared Function FindButton(ByVal c As Windows.Forms.Control, ByVal sText As String) As Windows.Forms.Button
            For Each cSub As Windows.Forms.Control In c.Controls
                If TypeOf cSub Is Windows.Forms.Button AndAlso cSub.Text = sText Then Return DirectCast(cSub, Windows.Forms.Button)
                Dim btn As Windows.Forms.Button = FindButton(cSub, sText)
                If btn IsNot Nothing Then Return btn
            Next
            Return Nothing
        End Function

        Private Sub Pick(ByVal tree As TreeView)
            Dim listPick As String() = If(tree.Text = "Select Aircraft Folders", AircraftFolders, Folders)
            If tree.Text = "Select Aircraft Folders" Then
                Assert.NotNull(AircraftFolders)
            Else
                Trees.Add(tree.Text)
            End If
            If Check1 Then tree.chkUser1.Checked = True
            For Each sFolder As String In listPick
                CheckFolder(tree, sFolder)
            Next
            If listPick.Length > 0 Then tree.btnGo.PerformClick() Else tree.Close()
        End Sub

        Private Sub Collect(ByVal frm As CollectAircraft)
            ' Select opens "Select Aircraft Folders" and fills the list from the folders picked there.
            If AircraftFolders IsNot Nothing Then frm.rbSelect.Checked = True
            Pool = frm.lbAC.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList()
            If PickTitle IsNot Nothing Then
                frm.lbAC.SelectedIndex = frm.lbAC.Items.IndexOf(PickTitle)
                frm.btnSave.PerformClick()
            Else
                frm.btnSaveAll.PerformClick()
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Dispose()
            MessageBox_NonModal.CloseMsgBox()
            If exStep IsNot Nothing Then Throw New Exception("UI step failed", exStep)
        End Sub

    End Class

End Class
