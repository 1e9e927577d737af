''' <summary>
''' The simulator stand-ins of stubs/: the installs found at start, the
''' target simulator chosen (aircraft list resolved against it), the scenery library entry, and the
''' missing-texture and duplicate-title checks. The aircraft list is tests/Data/sim/Aircraft_Sim.txt:
''' AC#1-4 are installed in both stand-ins, AC#5 only in FSX, AC#6 in neither.
''' </summary>
Public Class SimulatorTests

    Private Shared ReadOnly DataDir As String = Path.Combine(TestHome.Repo, "tests", "Data", "sim")

    ''' <summary>The aircraft list of the sim file set, parsed as GetAircraftFile parses it.</summary>
    Private Shared Sub LoadSimAircraft()
        Common.listAC_Main.Clear()
        Common.listFP_Main.Clear()
        Common.listMissingACs.Clear()
        For Each sLine As String In File.ReadAllLines(Path.Combine(DataDir, "Aircraft_Sim.txt"))
            Dim ac As New listAC.ACListItem
            Dim sMsg As String = ""
            Assert.True(File_Handling.ACListItemFromFileLine(sLine, ac, sMsg), sMsg)
            Common.listAC_Main.Add(ac)
        Next
    End Sub

    Private Shared Function MissingTitles() As String()
        Return Common.listAC_Main.Where(Function(ac) ac.Path = "").Select(Function(ac) ac.Title).ToArray
    End Function

    Private Shared Sub Run(ByVal sFile As String, ByVal sArgs As String)
        Dim p As Process = Process.Start(New ProcessStartInfo(sFile, sArgs) With {.UseShellExecute = False})
        p.WaitForExit()
    End Sub

    ''' <summary>Shows and disposes a new Main_Panel, so that Main_Panel_Load runs as at start.</summary>
    Private Shared Sub StartMainPanel()
        Common.sPath_FS9 = ""
        Common.sPath_FSX = ""
        Using f As New Main_Panel
            f.Show()
        End Using
    End Sub

    ''' <summary>Main_Panel.SceneryLibrary (private) in its create or search form.</summary>
    Private Shared Function SceneryLibrary(ByVal f As Main_Panel, ByVal sLocal As String, ByVal bCreate As Boolean, ByRef sTitle As String) As Integer
        Dim args() As Object = {sLocal, bCreate, sTitle, False, True}
        Dim n As Integer = CInt(GetType(Main_Panel).GetMethod("SceneryLibrary", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, args))
        sTitle = CStr(args(2))
        Return n
    End Function

    ''' <summary>
    ''' Runs act and closes each modal message box it shows (a form timer ticks in the box's own
    ''' message loop); returns the texts of those boxes.
    ''' </summary>
    Private Shared Function AnswerMessageBoxes(ByVal act As Action) As List(Of String)
        Dim listText As New List(Of String)
        Using tmr As New Windows.Forms.Timer
            tmr.Interval = 100
            AddHandler tmr.Tick, Sub()
                                     For Each frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                         If frm.GetType.Name = "MessageBoxForm" Then
                                             listText.Add(BoxText(frm))
                                             frm.Close()
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            act()
        End Using
        Return listText
    End Function

    ''' <summary>The installs found at start (and the stored-folder shortcut of Main_Panel_Load).</summary>
    <Fact>
    Public Sub StartFindsInstallsFromStoredFoldersOrRegistry()
        TestHome.Prepare()
        Dim sSims As String = TestHome.Stubs()
        Dim sIni As String = Path.Combine(TestHome.SP, "AIFP.ini")
        ' The tests' registry (TestHome.RegistryPath) starts empty.
        Try
            ' No registry values: a stored folder that still holds FS9.exe is used; one that does
            ' not hold FSX.exe leaves FSX not found.
            File.WriteAllLines(sIni, {"No Automatic Updates=True", "FS9 Base Folder=" & Path.Combine(sSims, "FS9"), "FSX Base Folder=" & sSims})
            StartMainPanel()
            Assert.Equal(Path.Combine(sSims, "FS9"), Common.sPath_FS9)
            Assert.Equal("", Common.sPath_FSX)

            ' No stored folders: both installs come from the registry values "EXE Path" (9.0) and
            ' "SetupPath" (10.0), and are then stored.
            Run("sh", """" & Path.Combine(TestHome.Repo, "stubs", "setup-registry.sh") & """ """ & sSims & """")
            File.WriteAllLines(sIni, {"No Automatic Updates=True", "FS9 Base Folder=", "FSX Base Folder="})
            StartMainPanel()
            Assert.Equal(Path.Combine(sSims, "FS9"), Common.sPath_FS9)
            Assert.Equal(Path.Combine(sSims, "FSX"), Common.sPath_FSX)
            Assert.Equal(Common.sPath_FS9, Common.sBaseFolder_FS9)
            Assert.Equal(Common.sPath_FSX, Common.sBaseFolder_FSX)

            ' Both simulator buttons are then enabled.
            Dim rbFS9 As New Windows.Forms.RadioButton With {.Enabled = False}
            Dim rbFSX As New Windows.Forms.RadioButton With {.Enabled = False}
            Common.SetFSVerRBs(rbFS9, rbFSX, Common.fTargetFSVer, True)
            Assert.True(rbFS9.Enabled)
            Assert.True(rbFSX.Enabled)
        Finally
            File.Delete(sIni)
            ' As after StartByTimer, and the defaults the empty ini changed.
            Common.bStartup = False
            Common.bShowMissingACs = True
        End Try
    End Sub

    ''' <summary>SelectFSVersion, as the FS9/FSX buttons of Main, FP Editor and MissingACs call it.</summary>
    <Fact>
    Public Sub ChoosingTheTargetResolvesTheAircraftList()
        TestHome.Prepare()
        TestHome.Stubs()
        LoadSimAircraft()
        Common.bStartup = False
        Common.sBaseFolder_FS9 = Common.sPath_FS9
        Common.sBaseFolder_FSX = Common.sPath_FSX

        Common.SelectFSVersion(True, False)
        Assert.Equal(Common.FSVER_FS9, Common.fTargetFSVer)
        Assert.True(Common.bTargetFSVerInstalled)
        Assert.Equal("FS9", Common.sTargetFSVer)
        Assert.Equal({"AI B777-200 American", "AI A340-600 Virgin"}, MissingTitles())
        Assert.Equal(MissingTitles(), Common.listMissingACs.Select(Function(ma) ma.Title).ToArray)
        Assert.StartsWith(Common.sPath_FS9, Common.listAC_Main(0).Path)

        Common.SelectFSVersion(False, True)
        Assert.Equal(Common.FSVER_FSX, Common.fTargetFSVer)
        Assert.True(Common.bTargetFSVerInstalled)
        Assert.Equal({"AI A340-600 Virgin"}, MissingTitles())
        Assert.Equal(MissingTitles(), Common.listMissingACs.Select(Function(ma) ma.Title).ToArray)
        Assert.StartsWith(Common.sPath_FSX, Common.listAC_Main(0).Path)

        ' A base folder the user declined ("*"): FS9 is the target but not installed, so every
        ' aircraft is missing.
        Common.sBaseFolder_FS9 = "*"
        Common.sPath_FS9 = ""
        Common.SelectFSVersion(True, False)
        Assert.Equal(Common.FSVER_FS9, Common.fTargetFSVer)
        Assert.False(Common.bTargetFSVerInstalled)
        Assert.Equal(6, Common.listMissingACs.Count)
    End Sub

    ''' <summary>Main_Panel.SceneryLibrary, as btnSave_Click calls it after a compile.</summary>
    <Fact>
    Public Sub SceneryLibraryEntryIsAppendedToEachSimulatorsSceneryCfg()
        TestHome.Prepare()
        Dim sSims As String = TestHome.Stubs()
        Dim sName As String = ""
        ' FSX's library is C:\ProgramData\Microsoft\FSX\scenery.cfg, relative to the current folder
        ' here: linked to the stand-in there, as stubs/start.sh links it beside the exe.
        Run("sh", "-c ""mkdir -p C: && ln -sfn '" & Path.Combine(sSims, "ProgramData") & "' C:/ProgramData && ln -sfn C:/ProgramData/Microsoft/FSX/scenery.cfg 'C:\ProgramData\Microsoft\FSX\scenery.cfg'""")
        Common.bStartup = True
        Try
            Using f As New Main_Panel
                ' FS9: a folder under the simulator gets a relative Local= and the next area and
                ' layer numbers.
                f.rbFS9.Checked = True
                Dim sLocal As String = Common.sPath_FS9 & "\Addon Scenery\AIFP Sim"
                Assert.Equal(1, SceneryLibrary(f, sLocal, True, "AIFP Sim Traffic"))
                Assert.EndsWith(String.Join(vbCrLf, {"", "[Area.004]", "Title=AIFP Sim Traffic", "Local=Addon Scenery\AIFP Sim", "Remote=", _
                                                     "Active=TRUE", "Required=FALSE", "Layer=4", ""}), File.ReadAllText(Path.Combine(sSims, "FS9", "scenery.cfg")))
                ' The search by folder then finds it, so no second entry is offered.
                Assert.Equal(0, SceneryLibrary(f, sLocal, False, sName))
                Assert.Equal("AIFP Sim Traffic", sName)

                ' FSX: a folder outside the simulator is written as Remote=.
                f.rbFSX.Checked = True
                Dim sRemote As String = Path.Combine(sSims, "Addon", "AIFP Sim")
                Assert.Equal(1, SceneryLibrary(f, sRemote, True, "AIFP Sim FSX"))
                Assert.EndsWith(String.Join(vbCrLf, {"", "[Area.004]", "Title=AIFP Sim FSX", "Local=", "Remote=" & sRemote, _
                                                     "Active=TRUE", "Required=FALSE", "Layer=4", ""}), File.ReadAllText(Path.Combine(sSims, "ProgramData", "Microsoft", "FSX", "scenery.cfg")))
                ' The search finds it again by its Remote path.
                sName = ""
                Assert.Equal(0, SceneryLibrary(f, sRemote, False, sName))
                Assert.Equal("AIFP Sim FSX", sName)

                ' Nothing is written without a folder, or without an installed simulator.
                Assert.Equal(-1, SceneryLibrary(f, "", True, "AIFP Sim FSX"))
                Common.sPath_FSX = ""
                Assert.Equal(-1, SceneryLibrary(f, sRemote, True, "AIFP Sim FSX"))
            End Using
        Finally
            Run("sh", "-c ""rm -f C:/ProgramData 'C:\ProgramData\Microsoft\FSX\scenery.cfg'""")
            Common.bStartup = False
        End Try
    End Sub

    ''' <summary>Common.CheckMissingACs, as Aircraft > Check for Missing Texture Folders calls it.</summary>
    <Fact>
    Public Sub MissingTextureFoldersAreFoundForInstalledTitles()
        TestHome.Prepare()
        TestHome.Stubs()
        LoadSimAircraft()
        Dim listTitles As New List(Of String)
        Dim listTextures As New List(Of String)

        ' FS9's Delta [fltsim] names texture.DAL, which is not there; AC#5 and AC#6 are not installed.
        Common.CheckMissingACs(listTitles, listTextures, Common.FSVER_FS9)
        Assert.Equal({"AI A340-600 Virgin", "AI B777-200 American"}, listTitles)
        Assert.Equal({"texture.DAL (AI B737-800 Delta)"}, listTextures)

        ' FSX has texture.DAL; its Air Canada [fltsim] names texture.ACA, which is missing.
        Common.listAC_Main.Add(New listAC.ACListItem With {.RefNo = 7, .Title = "AI B777-200 Air Canada", .Cruise = 490})
        listTitles.Clear()
        listTextures.Clear()
        Common.CheckMissingACs(listTitles, listTextures, Common.FSVER_FSX)
        Assert.Equal({"AI A340-600 Virgin"}, listTitles)
        Assert.Equal({"texture.ACA (AI B777-200 Air Canada)"}, listTextures)
    End Sub

    ''' <summary>Common.CheckDuplicateACs, as Aircraft > Check for Duplicate Installed Aircraft calls it.</summary>
    <Fact>
    Public Sub DuplicateInstalledTitlesAreReported()
        TestHome.Prepare()
        Dim sSims As String = TestHome.Stubs()

        Assert.Equal({"The following installed aircraft titles are duplicated: " & vbCrLf & "AI A320 Lufthansa"}, _
                     AnswerMessageBoxes(Sub() Common.CheckDuplicateACs(Common.FSVER_FS9)))
        Assert.Equal({"The following installed aircraft titles are duplicated: " & vbCrLf & "AI B747-400 British Airways"}, _
                     AnswerMessageBoxes(Sub() Common.CheckDuplicateACs(Common.FSVER_FSX)))

        ' Without the second A320 Lufthansa the short note "No duplicates found" is shown instead.
        Directory.Delete(Path.Combine(sSims, "FS9", "Aircraft", "AI_A319"), True)
        Assert.Empty(AnswerMessageBoxes(Sub() Common.CheckDuplicateACs(Common.FSVER_FS9)))
        Dim frmNote As MessageBox_NonModal = Windows.Forms.Application.OpenForms.OfType(Of MessageBox_NonModal).Single
        Assert.Equal("No duplicates found", frmNote.Controls(0).Text)
        MessageBox_NonModal.CloseMsgBox()
    End Sub

End Class
