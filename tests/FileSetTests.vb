''' <summary>
''' Open a flight-plan set (.txt, .zip, .bgl), reload, merge, save, delete/new and compile,
''' through File_Handling, Compiler and CompileDialog as the menus and buttons call them, on the
''' TTools-style sets of tests/Data/fileset (Test: 5 plans, 14 legs, 4 aircraft, 8 airports;
''' Merge: 2 plans written with FSX day numbers).
''' </summary>
Public Class FileSetTests

    Private sDir As String

    ''' <summary>Fresh lists, stand-ins and a temp copy of the test sets; FS9 is the target.</summary>
    Private Sub Start(ByVal fFSVer As Integer)
        TestHome.Prepare()
        TestHome.Stubs()
        Common.sBaseFolder_FS9 = Common.sPath_FS9
        Common.sBaseFolder_FSX = Common.sPath_FSX
        Common.bStartup = False
        Common.bAbort = False
        Common.bCompileRaw = False
        ' Warnings only inform (a MsgBox would stop the test); errors are still reported.
        Common.bSuppressWarnings = True
        ' Times in UTC and ICAO codes, as the files hold them.
        Common.bUseLocalTime = False
        Common.bUseSummerTime = False
        Common.bUseIATA = False
        Common.nTimeZoneOffset = 0
        Common.listFP_Main.Clear()
        Common.listAC_Main.Clear()
        Common.listAP_Main.Clear()
        Common.listCfg.Clear()
        Common.sLastFileLoaded = ""
        Common.bFPListChanged = False
        Common.bACListChanged = False
        Common.SelectFSVersion(fFSVer = Common.FSVER_FS9, fFSVer = Common.FSVER_FSX)
        sDir = Path.Combine(Path.GetTempPath(), "aifp-fileset-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        For Each sFile As String In Directory.GetFiles(Path.Combine(TestHome.Repo, "tests", "Data", "fileset"))
            File.Copy(sFile, Path.Combine(sDir, Path.GetFileName(sFile)))
        Next
    End Sub

    Private Function SetFile(ByVal sName As String) As String
        Return Path.Combine(sDir, sName)
    End Function

    ''' <summary>Each plan as the file line the program writes (UTC, days on weekly ETAs).</summary>
    Private Shared Function PlanLines() As List(Of String)
        Return Common.listFP_Main.Select(Function(fp) File_Handling.FPListItemToFileLine(fp, True, True)).OrderBy(Function(s) s, StringComparer.Ordinal).ToList()
    End Function

    Private Shared Function AircraftLines() As List(Of String)
        Return Common.listAC_Main.Select(Function(ac) File_Handling.ACListItemToFileLine(ac)).OrderBy(Function(s) s, StringComparer.Ordinal).ToList()
    End Function

    Private Shared Function AirportLines() As List(Of String)
        Return Common.listAP_Main.Select(Function(ap) File_Handling.APListItemToFileLine(ap)).OrderBy(Function(s) s, StringComparer.Ordinal).ToList()
    End Function

    Private Function PlanOf(ByVal sReg As String) As ListFP.FPListItem
        Return Common.listFP_Main.Single(Function(f) f.ACReg = sReg)
    End Function

    Private Function Compile(ByVal fFSVer As Integer, ByVal sName As String) As String
        Dim sPath As String = If(fFSVer = Common.FSVER_FSX, Common.sPath_FSX, Common.sPath_FS9) & "\Scenery\World\Scenery\" & sName
        Common.SelectFSVersion(fFSVer = Common.FSVER_FS9, fFSVer = Common.FSVER_FSX)
        ' Main's "Compile and Save" with the loaded airline's old-file search left out.
        Assert.Equal(fFSVer, CompileDialog.Open(sPath, False, True, False, ""))
        Return sPath
    End Function

    <Fact>
    Public Sub OpenTextSetFillsListsConfigAndReloads()
        Start(Common.FSVER_FS9)
        Assert.True(File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt")))
        Assert.Equal(5, Common.listFP_Main.Count)
        Assert.Equal(14, Common.listFP_Main.Sum(Function(f) f.Legs.Count))
        Assert.Equal(4, Common.listAC_Main.Count)
        Assert.Equal(8, Common.listAP_Main.Count)
        ' Companion AIFPCfg_Test.txt gives the header; every aircraft is installed in FS9.
        Assert.Equal("Test Airways", Utilities.GetCfgItem(Common.listCfg, 0, "Airline"))
        Assert.Equal("TESTAIR", Utilities.GetCfgItem(Common.listCfg, 0, "Callsign"))
        Assert.All(Common.listAC_Main, Sub(ac) Assert.StartsWith(Common.sPath_FS9, ac.Path))
        Assert.Empty(Common.listMissingACs)
        Assert.Equal(SetFile("Flightplans_Test.txt"), Common.sCurrentFPFile)
        Dim listBefore As List(Of String) = PlanLines()

        Common.listFP_Main.RemoveAt(0)
        Assert.True(File_Handling.ReloadLastFile(Common.listFP_Main, Common.listAC_Main, Common.listAP_Main, True))
        Assert.Equal(listBefore, PlanLines())
        Assert.Equal("Test Airways", Utilities.GetCfgItem(Common.listCfg, 0, "Airline"))
    End Sub

    <Fact>
    Public Sub OpenZipPackageTakesConfigAndLogo()
        Start(Common.FSVER_FS9)
        Dim sPkg As String = SetFile("pkg")
        Directory.CreateDirectory(sPkg)
        For Each sName As String In {"Aircraft_Test.txt", "Airports_Test.txt"}
            File.Copy(SetFile(sName), Path.Combine(sPkg, sName))
        Next
        ' A package's plan file has no //FSXDAYS line: FS_Version in aifp.cfg names the day encoding.
        File.WriteAllLines(Path.Combine(sPkg, "Flightplans_Test.txt"), File.ReadAllLines(SetFile("Flightplans_Test.txt")).Skip(1))
        File.WriteAllLines(Path.Combine(sPkg, "aifp.cfg"), {"[main]", "Airline=Zip Airways", "Callsign=ZIPPY", "Season=Summer 2024", "FS_Version=FS9"})
        Using bmp As New System.Drawing.Bitmap(8, 4)
            bmp.Save(Path.Combine(sPkg, "logo.gif"), System.Drawing.Imaging.ImageFormat.Gif)
        End Using
        System.IO.Compression.ZipFile.CreateFromDirectory(sPkg, SetFile("ZipAir.zip"))

        Assert.True(File_Handling.LoadMainFile(SetFile("ZipAir.zip")))
        Assert.Equal(5, Common.listFP_Main.Count)
        Assert.Equal(4, Common.listAC_Main.Count)
        Assert.Equal("Zip Airways", Utilities.GetCfgItem(Common.listCfg, 0, "Airline"))
        Assert.Equal("Summer 2024", Utilities.GetCfgItem(Common.listCfg, 0, "Season"))
        Assert.True(File.Exists(Path.Combine(TestHome.SP, "airlinelogo.gif")))
        Assert.EndsWith("\Scenery\World\Scenery\Traffic_ZipAir.bgl", CompileDialog.MakeTrafficFileName(Common.sLastFileLoaded, Common.FSVER_FS9, False, True))
    End Sub

    <Fact>
    Public Sub MergeAddsSecondSetAndKeepsTheFirst()
        Start(Common.FSVER_FS9)
        File_Handling.LoadMainFile(SetFile("Flightplans_Merge.txt"))
        Dim sBgl As String = Compile(Common.FSVER_FS9, "Traffic_Merged.bgl")
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        ' Main's and the editor's "Merge": LoadFile into the lists already held.
        Assert.True(File_Handling.LoadFile(SetFile("Flightplans_Merge.txt"), Common.listFP_Main, Common.listAC_Main, Common.listAP_Main))
        Assert.Equal(7, Common.listFP_Main.Count)
        Assert.Equal(18, Common.listFP_Main.Sum(Function(f) f.Legs.Count))
        Assert.Equal({1, 2, 3, 4, 5}, Common.listAC_Main.Select(Function(ac) ac.RefNo).OrderBy(Function(n) n))
        ' The first set's airports stay besides the merged ones; so does its config.
        Assert.Equal(12, Common.listAP_Main.Count)
        Assert.Equal("Test Airways", Utilities.GetCfgItem(Common.listCfg, 0, "Airline"))
        Assert.Equal(SetFile("Flightplans_Test.txt"), Common.sCurrentFPFile)
        ' A traffic file merged in doubles the (halved) cruise speeds of its own aircraft only.
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        Assert.True(File_Handling.LoadFile(sBgl, Common.listFP_Main, Common.listAC_Main, Common.listAP_Main))
        Assert.Equal({490, 447, 453, 447, 452}, Common.listAC_Main.Select(Function(ac) ac.Cruise))
    End Sub

    <Fact>
    Public Sub SaveWritesFourFilesThatReloadToTheSameLists()
        Start(Common.FSVER_FS9)
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        Dim listPlans As List(Of String) = PlanLines(), listAircraft As List(Of String) = AircraftLines(), listAirports As List(Of String) = AirportLines()
        Dim sOut As String = SetFile("Flightplans_Out.txt")

        ' "Save File Set": validation, then the save to the named plan file.
        Assert.True(File_Handling.ValidateListsForSave(Common.listFP_Main, Common.listAC_Main, Common.listAP_Main, Nothing, Nothing, -1))
        Assert.Equal(sOut, File_Handling.SaveToFile(sOut, False, Nothing, Nothing, False))
        For Each sName As String In {"Aircraft_Out.txt", "Airports_Out.txt", "AIFPCfg_Out.txt"}
            Assert.True(File.Exists(SetFile(sName)), sName)
        Next
        Assert.Equal("//FSXDAYS=FALSE", File.ReadLines(sOut).First())

        Common.listCfg.Clear()
        Assert.True(File_Handling.LoadMainFile(sOut))
        Assert.Equal(listPlans, PlanLines())
        Assert.Equal(listAircraft, AircraftLines())
        Assert.Equal(listAirports, AirportLines())
        Assert.Equal("Test Airways", Utilities.GetCfgItem(Common.listCfg, 0, "Airline"))
    End Sub

    <Fact>
    Public Sub EditorDeletesAllPlansAndStartsNewSet()
        Start(Common.FSVER_FS9)
        FPEditor.Open(-1)
        Try
            File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
            FPEditor.frmFPEditor.mnuFP_Clear.PerformClick()
            Assert.Empty(Common.listFP_Main)
            Assert.Empty(Common.listAP_Main)
            Assert.Equal(4, Common.listAC_Main.Count)

            File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
            FPEditor.frmFPEditor.mnuFP_New.PerformClick()
            Assert.Empty(Common.listFP_Main)
            Assert.Empty(Common.listAC_Main)
            Assert.Equal("", Common.sCurrentFPFile)
        Finally
            FPEditor.frmFPEditor.Dispose()
            FPEditor.frmFPEditor = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub EditorFileMenuSavesChangesAndCompilesAgain()
        Start(Common.FSVER_FSX)
        FPEditor.Open(-1)
        Try
            With FPEditor.frmFPEditor
                File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
                .mnuFile.ShowDropDown()
                Assert.False(.mnuFile_Save.Enabled)
                .mnuFile.HideDropDown()

                ' A change enables "Save File Set", which writes back to the opened set.
                ListFP.DeleteFPListItem_Index(Common.listFP_Main, 0, True)
                FPEditor.FPListChanged(1, True, -1)
                Common.sLastCompilePath = Common.sPath_FSX & "\Scenery\World\Scenery\Traffic_Again.bgl"
                Common.fLastCompile_FSVer = Common.FSVER_FSX
                .mnuFile.ShowDropDown()
                Assert.True(.mnuFile_Save.Enabled)
                .mnuFile.HideDropDown()
                With AIFP2.My.MyProject.Forms.Main_Panel
                    .mnuFile.ShowDropDown()
                    Assert.True(.mnuFile_Save.Enabled)
                    .mnuFile.HideDropDown()
                End With
                Assert.Equal(SetFile("Flightplans_Test.txt"), Common.sCurrentFPFile)
                .mnuFile_Save.PerformClick()
                Assert.Equal(5, File.ReadAllLines(SetFile("Flightplans_Test.txt")).Length)

                ' "Compile Again" recompiles to the last compile path without the dialog.
                .mnuFile_CompileAgain.PerformClick()
                Assert.Equal(1, Compiler.IsTrafficFile(Common.sLastCompilePath, False))
            End With
        Finally
            FPEditor.frmFPEditor.Dispose()
            FPEditor.frmFPEditor = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub CompiledFSXFileOpensToTheSamePlansAircraftAndAirports()
        Start(Common.FSVER_FSX)
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        Dim listPlans As List(Of String) = PlanLines(), listAirports As List(Of String) = AirportLines()
        Dim listTitles As List(Of String) = Common.listAC_Main.Select(Function(ac) ac.RefNo & " " & ac.Title).OrderBy(Function(s) s).ToList()

        Dim sBgl As String = Compile(Common.FSVER_FSX, "Traffic_Test.bgl")
        Assert.Equal(1, Compiler.IsTrafficFile(sBgl, False))

        Assert.True(File_Handling.LoadMainFile(sBgl))
        Assert.Equal(listPlans, PlanLines())
        Assert.Equal(listTitles, Common.listAC_Main.Select(Function(ac) ac.RefNo & " " & ac.Title).OrderBy(Function(s) s).ToList())
        Assert.Equal(listAirports, AirportLines())
    End Sub

    <Fact>
    Public Sub FS9AndFSXFormatsDiffer()
        Start(Common.FSVER_FS9)
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        Dim sFS9 As String = Compile(Common.FSVER_FS9, "Traffic_Test.bgl")
        Dim sFSX As String = Compile(Common.FSVER_FSX, "Traffic_Test.bgl")
        ' Index record 3 names the flight-plan block: 3 for FS9, 5 for FSX; the FS9-only check
        ' refuses the FSX file. FSX legs carry 4-byte times (16 bytes a leg against 12).
        Assert.Equal(3, File.ReadAllBytes(sFS9)(224))
        Assert.Equal(5, File.ReadAllBytes(sFSX)(224))
        Assert.Equal(1, Compiler.IsTrafficFile(sFS9, True))
        Assert.Equal(0, Compiler.IsTrafficFile(sFSX, True))
        ' The old-file check of "Compile and Save" finds the airline's files whatever the case of "traffic".
        Dim sScenery As String = Common.sPath_FS9 & "\Scenery\World\Scenery"
        File.Copy(sFS9, sScenery & "\Traffic_TestAirways_2024.bgl")
        File.Copy(sFS9, sScenery & "\traffic_Test_Airways_2023.bgl")
        Dim listOld As New List(Of String)
        GetType(CompileDialog).GetMethod("CheckForOldFiles", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {listOld, sScenery, "Test Airways", sFS9, Common.FSVER_FS9})
        Assert.Equal(2, listOld.Count)

        Dim listFP As New List(Of ListFP.FPListItem), listAC As New List(Of listAC.ACListItem), listAP As New List(Of listAP.APListItem)
        Assert.True(Compiler.DecompileTrafficBGL(sFS9, listAP, listAC, listFP, False))
        ' FS9 keeps daily and 12-hour times to the minute, but a week has only 8192 steps: weekly
        ' times come back on the next step (at most 2 minutes later).
        Dim fpDaily = listFP.Single(Function(f) f.ACReg = "D-ABVA"), fpWeekly = listFP.Single(Function(f) f.ACReg = "PH-BXA")
        Assert.Equal({8 * 60, 19 * 60}, fpDaily.Legs.Select(Function(l) l.DepTime))
        Assert.Equal(8 * 60, fpDaily.Legs(1).Duration)
        For i As Integer = 0 To 3
            Dim legIn As ListFP.FPListItem.Leg = PlanOf("PH-BXA").Legs(i), legOut As ListFP.FPListItem.Leg = fpWeekly.Legs(i)
            Assert.InRange(legOut.DepTime - legIn.DepTime, 0, 2)
            Assert.InRange(legOut.DepTime + legOut.Duration - (legIn.DepTime + legIn.Duration), 0, 2)
        Next
        ' Cruise speeds are stored halved, so an odd speed loses one knot.
        Assert.Equal(446, listAC.Single(Function(ac) ac.RefNo = 2).Cruise)
        Assert.Equal(490, listAC.Single(Function(ac) ac.RefNo = 1).Cruise)

        listFP.Clear() : listAC.Clear() : listAP.Clear()
        Assert.True(Compiler.DecompileTrafficBGL(sFSX, listAP, listAC, listFP, False))
        ' FSX keeps weekly times exactly (the week is shifted by a day inside the file).
        Assert.Equal(PlanOf("PH-BXA").Legs.Select(Function(l) l.DepTime), listFP.Single(Function(f) f.ACReg = "PH-BXA").Legs.Select(Function(l) l.DepTime))
        Assert.Equal(5 * 1440 + 7 * 60, listFP.Single(Function(f) f.ACReg = "F-GKXA").Legs(0).DepTime)

        ' Raw mode writes speeds as they are and no marker airport.
        Common.bCompileRaw = True
        Dim sRaw As String = Path.Combine(sDir, "Traffic_Raw.bgl")
        Assert.True(Compiler.CompileTrafficFile(sRaw, Common.listFP_Main, Common.listAP_Main, Common.listAC_Main, Common.FSVER_FSX))
        listFP.Clear() : listAC.Clear() : listAP.Clear()
        Compiler.DecompileTrafficBGL(sRaw, listAP, listAC, listFP, False)
        Assert.Equal(447, listAC.Single(Function(ac) ac.RefNo = 2).Cruise)
        Assert.Equal(8, listAP.Count)
    End Sub

    <Fact>
    Public Sub DayEncodingFollowsTheFSXDaysHeader()
        Start(Common.FSVER_FS9)
        ' Flightplans_Merge.txt starts with //FSXDAYS=TRUE: its day 2 (0 = Monday) is Wednesday,
        ' day 3 in the program's Sunday-based days; daily plans are not shifted.
        File_Handling.LoadMainFile(SetFile("Flightplans_Merge.txt"))
        Assert.Equal(3 * 1440 + 9 * 60, PlanOf("N3734J").Legs(0).DepTime)
        Assert.Equal(3 * 1440 + 15 * 60, PlanOf("N3734J").Legs(1).DepTime)
        Assert.Equal(6 * 60 + 30, PlanOf("N3733J").Legs(0).DepTime)
        ' Saved files always carry FS9 (Sunday-based) days under //FSXDAYS=FALSE.
        File_Handling.SaveToFile(SetFile("Flightplans_Days.txt"), False, Nothing, Nothing, False)
        Dim asLines() As String = File.ReadAllLines(SetFile("Flightplans_Days.txt"))
        Assert.Equal("//FSXDAYS=FALSE", asLines(0))
        Assert.Contains(asLines, Function(s) s.StartsWith("AC#5,N3734J,100%,Week,IFR,3/09:00,3/13:30,"))

        ' //FSXDAYS=FALSE keeps the days; the day shift wraps Saturday to Sunday.
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        Assert.Equal(5 * 1440 + 7 * 60, PlanOf("F-GKXA").Legs(0).DepTime)
        Dim fp6 As New ListFP.FPListItem With {.ACRefNo = 1, .Repeat = 10080}
        fp6.Legs.Add(New ListFP.FPListItem.Leg With {.DepTime = 6 * 1440 + 600, .ArrTime = 6 * 1440 + 700})
        ListFP.ChangeDayCode(fp6, 1)
        Assert.Equal(600, fp6.Legs(0).DepTime)
    End Sub

    <Fact>
    Public Sub RepeatPeriodsAndFieldRulesOfAPlanLine()
        Start(Common.FSVER_FS9)
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        Dim listReport As New List(Of String)
        Dim fp As New ListFP.FPListItem
        Dim sLegs As String = ",08:00,09:30,350,F,0400,EGLL,12:00,13:30,350,F,0401,EDDF"

        For Each kv In {Tuple.Create("1Hr", 60), Tuple.Create("8Hr", 480), Tuple.Create("12Hr", 720), Tuple.Create("24Hr", 1440), Tuple.Create("WEEK", 10080), Tuple.Create("3Hr", -1)}
            File_Handling.FPListItemFromFileLine("AC#1,D-ABVA,100%," & kv.Item1 & ",IFR" & sLegs, listReport, fp, Common.listAC_Main, Common.listAP_Main)
            Assert.Equal(kv.Item2, fp.Repeat)
        Next
        ' The line form comes back: hours for daily and shorter periods, "Week" with day numbers.
        Assert.Equal("AC#2,G-EUUB,50%,12Hr,IFR,01:00,02:05,200,R,0000,EHAM,03:00,04:05,200,R,0000,EGLL", File_Handling.FPListItemToFileLine(PlanOf("G-EUUB"), True, True))
        Assert.Equal("AC#4,F-GKXA,75%,Week,IFR,5/07:00,5/08:05,250,F,0100,EDDF,5/09:00,5/10:05,250,F,0101,LFPG", File_Handling.FPListItemToFileLine(PlanOf("F-GKXA"), True, True))
        ' An arrival past midnight wraps into the next day of the period.
        Assert.Equal(8 * 60, PlanOf("D-ABVA").Legs(1).Duration)

        ' A missing ETA is computed from the cruise speed; fields in the wrong form are reported
        ' and replaced, and a wrong field count is refused.
        listReport.Clear()
        Assert.True(File_Handling.FPListItemFromFileLine("AC#1,D-ABVA,100%,24Hr,IFR,08:00,,350,F,0400,EGLL,12:00,13:30,350,F,0401,EDDF", listReport, fp, Common.listAC_Main, Common.listAP_Main))
        Assert.InRange(fp.Legs(0).Duration, 30, 120)
        File_Handling.FPListItemFromFileLine("AC#1,D-ABVA,100,24Hr,XFR" & sLegs, listReport, fp, Common.listAC_Main, Common.listAP_Main)
        Assert.Equal(-1, fp.Level)
        Assert.Equal(-1, fp.IFR)
        Assert.Single(listReport)
        File_Handling.FPListItemFromFileLine("AC#1,D-ABVA,100%,24Hr,IFR,08:00,09:30,350,F,0400", listReport, fp, Common.listAC_Main, Common.listAP_Main)
        Assert.Empty(fp.Legs)
        Assert.Contains("Format is invalid", listReport.Last())
    End Sub

    <Fact>
    Public Sub ValidationErrorsThatStopSaveAndCompile()
        Start(Common.FSVER_FS9)
        File_Handling.LoadMainFile(SetFile("Flightplans_Test.txt"))
        Dim listReport As New List(Of String)
        Dim fp As ListFP.FPListItem = PlanOf("G-EUUB")

        ' A valid plan: no message, and a compile or save goes ahead without a question.
        Assert.True(Common.ValidateFP(fp, Common.listAC_Main, Common.listAP_Main, Common.FSVER_FS9, 1, listReport, Nothing, Nothing, True, False))
        Assert.True(fp.Valid)
        ' An airport missing from AirportList.dat is listed without a position, which
        ' ValidateListsForSave refuses for an FS9 compile.
        fp.Legs(0).Dest_ICAO = "ZZZZ"
        Assert.False(Common.ValidateFP(fp, Common.listAC_Main, Common.listAP_Main, Common.FSVER_FS9, 1, listReport, Nothing, New List(Of String), True, False))
        Assert.Contains(listReport, Function(s) s.Contains("No data available for airport ""ZZZZ"""))
        Assert.False(listAP.GetAPListItem_ICAO(Common.listAP_Main, "ZZZZ").PositionKnown)
        ' An aircraft not in the list makes the plan invalid, which blocks the compile
        ' (ValidateListsForSave: "errors that prevent them from being compiled").
        fp.Legs(0).Dest_ICAO = "EHAM"
        fp.ACRefNo = 9
        Common.ValidateFP(fp, Common.listAC_Main, Common.listAP_Main, Common.FSVER_FS9, 1, listReport, Nothing, Nothing, True, False)
        Assert.False(fp.Valid)
        ' A single leg is reported, but only as a warning.
        fp.ACRefNo = 2
        fp.Legs.RemoveAt(1)
        Assert.False(Common.ValidateFP(fp, Common.listAC_Main, Common.listAP_Main, Common.FSVER_FS9, 1, listReport, Nothing, Nothing, True, False))
        Assert.True(fp.Valid)
        ' A missing time is reported, also in a plan repeating within the day, and stays missing.
        fp.Repeat = 720
        fp.Legs(0).DepTime = Common.INVALID_TIME
        Common.bSuppressWarnings = False
        Common.ValidateFP(fp, Common.listAC_Main, Common.listAP_Main, Common.FSVER_FS9, 1, listReport, Nothing, Nothing, True, False)
        Common.bSuppressWarnings = True
        Assert.Contains(listReport, Function(s) s.Contains("Departure time missing or invalid"))
        Assert.Equal(Common.INVALID_TIME, fp.Legs(0).DepTime)
        ' An invalid plan blocks the compile even when the plans after it are valid.
        fp.ACRefNo = 9
        Common.listFP_Main.Remove(fp)
        Common.listFP_Main.Insert(0, fp)
        Using ui As New UiDriver()
            Assert.False(File_Handling.ValidateListsForSave(Common.listFP_Main, Common.listAC_Main, Common.listAP_Main, Nothing, Nothing, Common.FSVER_FS9))
            Assert.Contains(ui.Texts, Function(s) s.EndsWith("that prevent them from being compiled."))
        End Using

        ' Without aircraft the compiler writes nothing.
        Dim sPath As String = Path.Combine(sDir, "Traffic_None.bgl")
        Assert.False(Compiler.CompileTrafficFile(sPath, Common.listFP_Main, Common.listAP_Main, New List(Of listAC.ACListItem), Common.FSVER_FS9))
        Assert.False(File.Exists(sPath))
        ' A plan file not named "Flightplans..." is saved alone, without companion files.
        Assert.Equal(SetFile("Plans.txt"), File_Handling.SaveToFile(SetFile("Plans.txt"), False, Nothing, Nothing, False))
        Assert.Equal({"Plans.txt"}, Directory.GetFiles(sDir, "*.txt").Select(Function(s) Path.GetFileName(s)).Where(Function(s) Not s.Contains("_")))
    End Sub

End Class
