''' <summary>
''' The aircraft list, the installed aircraft (aircraft.cfg, .mdl), missing aircraft
''' and repaints, single and special liveries. Each test runs on a fresh copy of the simulator
''' stand-ins with FS9 as target and the test set of tests/Data/aircraft (its aircraft list has
''' installed, missing (AC#2), unused (AC#3) and duplicated (AC#5) titles). Dialogs are skipped by
''' calling the code below them; private steps are reached by reflection.
''' </summary>
Public Class AircraftTests

    Private Shared ReadOnly Data As String = Path.Combine(TestHome.Repo, "tests", "Data", "aircraft")
    Private Const Flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Instance Or
        System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic
    Private sSims As String

    ' Fresh stand-ins, FS9 as target, empty lists, a private Repaints folder.
    Private Sub Reset()
        TestHome.Prepare()
        sSims = TestHome.Stubs()
        Common.fTargetFSVer = Common.FSVER_FS9
        Common.bTargetFSVerInstalled = True
        Common.bBackupFiles = False
        Common.bUseACCfgCruiseSpeed = False
        Common.bAbort = False
        Common.sLastSimObjectsFolder = ""
        Common.listAC_Main.Clear()
        Common.listFP_Main.Clear()
        Common.listAP_Main.Clear()
        Common.listMissingACs.Clear()
        Common.listCfg.Clear()
        Common.listRepaintZips.Clear()
        Common.nHighestACRefNo = 0
        Common.sFolder_Repaints = Path.Combine(sSims, "Repaints")
        Directory.CreateDirectory(Common.sFolder_Repaints)
    End Sub

    ' The test set as the program parses it: aircraft lines, plan lines, aifp.cfg; aircraft paths
    ' resolved for FS9 and the missing-aircraft list made, as after a load.
    Private Sub LoadTestSet()
        Dim sMsg As String = ""
        Dim listReport As New List(Of String)
        For Each sLine As String In File.ReadAllLines(Path.Combine(Data, "Aircraft_H7.txt"))
            Dim ac As New listAC.ACListItem
            Assert.True(File_Handling.ACListItemFromFileLine(sLine, ac, sMsg))
            Common.listAC_Main.Add(ac)
            If ac.RefNo > Common.nHighestACRefNo Then Common.nHighestACRefNo = ac.RefNo
        Next
        For Each sLine As String In File.ReadAllLines(Path.Combine(Data, "Flightplans_H7.txt")).Skip(1)
            Dim fp As New ListFP.FPListItem
            Assert.True(File_Handling.FPListItemFromFileLine(sLine, listReport, fp, Common.listAC_Main, Common.listAP_Main))
            Common.listFP_Main.Add(fp)
        Next
        Utilities.ReadTextFile_List(Path.Combine(Data, "aifp.cfg"), Common.listCfg)
        listAC.FindPathsToACs(Common.listAC_Main, FSVersion.FS9)
        Common.FillMissingACsList()
    End Sub

    Private Function FS9Aircraft(ByVal sFolder As String) As String
        Return Path.Combine(sSims, "FS9", "Aircraft", sFolder)
    End Function

    Private Shared Function Invoke(ByVal o As Object, ByVal t As Type, ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return t.GetMethod(sName, Flags).Invoke(o, args)
    End Function

    Private Shared Function Plans(ByVal nRefNo As Integer) As List(Of String)
        Return Common.listFP_Main.Where(Function(fp) fp.ACRefNo = nRefNo).Select(Function(fp) fp.ACReg).ToList
    End Function

    ' The repaint archive named in aifp.cfg [Repaints]: a [fltsim.x].txt whose first block is
    ' another livery, and a texture folder nested in another folder.
    Private Shared Sub MakeRepaintZip(ByVal sZip As String)
        Using zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.Open(sZip, System.IO.Compression.ZipArchiveMode.Create)
            Using sw As New StreamWriter(zip.CreateEntry("[fltsim.x].txt").Open)
                sw.Write("[fltsim.x]" & vbCrLf & "title=AI A321 Vueling" & vbCrLf & "texture=VLG" & vbCrLf & vbCrLf & File.ReadAllText(Path.Combine(Data, "fltsim_Iberia.txt")))
            End Using
            Using sw As New StreamWriter(zip.CreateEntry("Iberia A321/texture.IBE/A321_T.bmp").Open)
                sw.Write("texture stand-in")
            End Using
        End Using
    End Sub

    '--------------------------------------------------------------------------------------------
    ' FPE Aircraft > Load, Merge, Save As (LoadFile with only the aircraft list, SaveToFile
    ' with bACOnly).
    <Fact>
    Public Sub LoadMergeAndSaveAircraftList()
        Reset()
        Dim sDir As String = Path.Combine(sSims, "lists")
        Directory.CreateDirectory(sDir)
        File.WriteAllLines(Path.Combine(sDir, "Aircraft_A.txt"), {"AC#3,490,""AI B747-400 Lufthansa""", "AC#1,400,""AI A319 British Airways"""})
        File.WriteAllLines(Path.Combine(sDir, "Aircraft_B.txt"), {"AC#10,453,""AI B737-800 KLM"""})

        Assert.True(File_Handling.LoadFile(Path.Combine(sDir, "Aircraft_A.txt"), Nothing, Common.listAC_Main, Nothing))
        Assert.Equal({1, 3}, Common.listAC_Main.Select(Function(ac) ac.RefNo))
        Assert.Equal(FS9Aircraft("AI_A319"), Common.listAC_Main(0).Path.Replace("\", "/"))
        File_Handling.LoadFile(Path.Combine(sDir, "Aircraft_B.txt"), Nothing, Common.listAC_Main, Nothing)
        Assert.Equal({1, 3, 10}, Common.listAC_Main.Select(Function(ac) ac.RefNo))

        Dim sOut As String = Path.Combine(sDir, "Aircraft_Out.txt")
        Assert.Equal(sOut, File_Handling.SaveToFile(sOut, False, Nothing, Nothing, True))
        Assert.Equal({"AC#1,400,""AI A319 British Airways""", "AC#3,490,""AI B747-400 Lufthansa""", "AC#10,453,""AI B737-800 KLM"""},
                     File.ReadAllLines(sOut))

        ' A line that is no aircraft is reported and leaves the aircraft before it as it was.
        File.WriteAllLines(Path.Combine(sDir, "Aircraft_C.txt"), {"AC#20,460,""AI A320 Lufthansa""", "AI A320 Air France"})
        Using New UiDriver()
            File_Handling.LoadFile(Path.Combine(sDir, "Aircraft_C.txt"), Nothing, Common.listAC_Main, Nothing)
        End Using
        Assert.True(Common.listAC_Main.Single(Function(ac) ac.RefNo = 20).Valid)
    End Sub

    ' FPE "Send Aircraft List to Text Editor" writes Work\Aircraft_TE.txt, hands it to the
    ' desktop and reloads it; an untouched file gives back the same list.
    <Fact>
    Public Sub TextEditorFileReloadsTheSameList()
        Reset()
        LoadTestSet()
        Dim listBefore As List(Of String) = Common.listAC_Main.Select(Function(ac) File_Handling.ACListItemToFileLine(ac)).ToList
        Dim sFile As String = Path.Combine(TestHome.SP, "Work", "Aircraft_TE.txt")
        Dim lstFile As New List(Of String)
        For Each ac As listAC.ACListItem In Common.listAC_Main
            lstFile.Add(File_Handling.ACListItemToFileLine(ac))
        Next
        Assert.True(Utilities.WriteTextFile_List(sFile, lstFile))

        ' AC#2 is missing here, so only the path-less reload is asserted (no load report).
        listAC.ClearACList(Common.listAC_Main)
        Dim listAgain As New List(Of String)
        Utilities.ReadTextFile_List(sFile, listAgain)
        For Each sLine As String In listAgain
            Dim ac As New listAC.ACListItem
            Assert.True(File_Handling.ACListItemFromFileLine(sLine, ac, ""))
            Common.listAC_Main.Add(ac)
        Next
        Assert.Equal(listBefore, Common.listAC_Main.Select(Function(ac) File_Handling.ACListItemToFileLine(ac)))
        Assert.Equal(0, Common.nHighestACRefNo)
    End Sub

    ' FPE Bulk-Add: CollectAircraft lists every installed title with its folder and
    ' cruise; MakeACListItem in mode -2 adds them and refuses a title already in the list.
    <Fact>
    Public Sub BulkAddAddsInstalledTitlesOnce()
        Reset()
        Dim listAvailable As New List(Of ACFileItem)
        Using frm As New CollectAircraft
            Assert.Equal("", frm.MakeAircraftList(Nothing, Common.FSVER_FS9, listAvailable))
        End Using
        Assert.Equal(10, listAvailable.Count)
        Dim acKLM As ACFileItem = listAvailable.First(Function(a) a.Title = "AI B737-800 KLM")
        Assert.Equal(FS9Aircraft("AI_B737-800"), acKLM.Folder.Replace("\", "/"))
        Assert.Equal(453, acKLM.Cruise)

        Dim nRefNo As Integer = 20
        Dim listErr As New List(Of String)
        For Each ac As ACFileItem In listAvailable
            Dim sErr As String = ""
            listAC.MakeACListItem(Common.listAC_Main, nRefNo, ac.Cruise, ac.Title, ac.Folder, -2, sErr, False, False)
            If sErr <> "" Then listErr.Add(sErr)
            nRefNo += 1
        Next
        ' "AI A320 Lufthansa" is installed twice; the second one is refused.
        Assert.Equal(9, Common.listAC_Main.Count)
        Assert.Equal({"An aircraft with the title ""AI A320 Lufthansa"" is already in the Aircraft List"}, listErr)
        Assert.Equal(29, Common.nHighestACRefNo)
    End Sub

    ' Aircraft Editor, list side: add a title, modify an entry's number and cruise, and
    ' re-point the plans of the old number (SwapFPACRefNo).
    <Fact>
    Public Sub EditorListSideAddsModifiesAndRepointsPlans()
        Reset()
        LoadTestSet()
        Dim sMsg As String = ""
        Assert.Equal(5, listAC.MakeACListItem(Common.listAC_Main, listAC.GetNextACRefNo, 490, "AI B747-400 British Airways",
                                              FS9Aircraft("AI_B747-400"), -1, sMsg, False, True))
        Assert.Equal(6, Common.listAC_Main(5).RefNo)

        Assert.Equal(0, listAC.MakeACListItem(Common.listAC_Main, 9, 450, "AI A319 British Airways", FS9Aircraft("AI_A319"), 0, sMsg, False, True))
        Assert.Equal("", sMsg)
        ListFP.SwapFPACRefNo(Common.listFP_Main, 1, 9, False, False)
        Assert.Equal({9, 450}, {Common.listAC_Main(0).RefNo, Common.listAC_Main(0).Cruise})
        Assert.Equal({"G-EUPA", "G-EUPB"}, Plans(9))
        Assert.Empty(Plans(1))

        ' A number held by another entry is refused.
        Assert.Equal(-1, listAC.MakeACListItem(Common.listAC_Main, 4, 450, "AI A319 British Airways", "", 0, sMsg, False, True))
        Assert.Equal("AC#4 already exists in the Aircraft List", sMsg)
    End Sub

    ' Aircraft Editor, file side: atc_id, cruise_speed and the FS9 model radius (4 bytes
    ' at offset 28 of the .mdl named by model\Model.cfg) are written back.
    <Fact>
    Public Sub EditorFileSideWritesCfgAndModelRadius()
        Reset()
        Dim listCfgLines As New List(Of String)
        Dim sTitle As String = "AI A319 British Airways"
        Dim sFolder As String = AircraftCfg.GetAircraftCfgByTitle(listCfgLines, sTitle, Common.FSVER_FS9)
        Assert.Equal(FS9Aircraft("AI_A319"), sFolder.Replace("\", "/"))
        Assert.Equal(17, AircraftCfg.GetModelRadius(sFolder, listCfgLines, sTitle))

        Assert.True(AircraftCfg.SaveAIDataItem(listCfgLines, sTitle, "atc_id", "G-EUPX", True))
        Assert.True(AircraftCfg.SaveAircraftCfgItem(listCfgLines, "[reference speeds]", "cruise_speed", "450"))
        Assert.True(AircraftCfg.SaveModelRadius(sFolder, listCfgLines, sTitle, 20))
        Assert.True(AircraftCfg.SaveAircraftCfg(sFolder, listCfgLines))

        Dim listAgain As New List(Of String)
        Assert.True(AircraftCfg.GetAircraftCfgByPath(sFolder, listAgain))
        Assert.Equal("G-EUPX", AircraftCfg.GetAIDataItem(listAgain, sTitle, "atc_id"))
        Assert.Equal("D-AIPA", AircraftCfg.GetAIDataItem(listAgain, "AI A320 Lufthansa", "atc_id"))
        Assert.Equal(450, AircraftCfg.GetCruiseSpeed(listAgain))
        Dim aMdl() As Byte = File.ReadAllBytes(Path.Combine(FS9Aircraft("AI_A319"), "model", "AI_A319.mdl"))
        Assert.Equal(20, BitConverter.ToInt32(aMdl, 28))
        Assert.Equal(20, AircraftCfg.GetModelRadius(sFolder, listAgain, sTitle))
        Assert.EndsWith("texture.BA/Thumbnail.jpg", AircraftCfg.GetImageFilePath(sFolder, listAgain, sTitle).Replace("\", "/"))

        ' The editor's Update: Heavy ticked is written as the "1" it reads, and typing over the
        ' selected title renames it.
        AircraftEditor.iSelect = -1
        Using ui As New UiDriver, frm As New AircraftEditor
            frm.Show()
            frm.tbFolder.Text = sFolder
            CallPrivate(frm, "GetAircraftData")
            frm.cbAircraft.SelectedIndex = frm.cbAircraft.FindStringExact("AI A320 Lufthansa")
            frm.cbAircraft.Focus()
            ' Keys typed into the combo's edit box (Mono's private textbox_ctrl), over its selected text.
            Dim tb As Windows.Forms.TextBox = CType(GetType(Windows.Forms.ComboBox).GetField("textbox_ctrl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm.cbAircraft), Windows.Forms.TextBox)
            tb.SelectAll()
            For Each c As Char In "AI A319 Lufthansa"
                Dim m As Windows.Forms.Message = Windows.Forms.Message.Create(tb.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)
                GetType(Windows.Forms.Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tb, {m})
            Next
            frm.chkHeavy.Checked = True
            frm.btnSaveToFile.Focus()
            Press(frm.btnSaveToFile)
            frm.Close()
            Assert.DoesNotContain(ui.Texts, Function(s) s.StartsWith("You have edited"))
        End Using
        AircraftCfg.GetAircraftCfgByPath(sFolder, listAgain)
        Assert.Equal("1", AircraftCfg.GetAIDataItem(listAgain, "AI A319 Lufthansa", "atc_heavy"))

        ' A title picked from the list once the folder is read: Heavy unticked is written as "0".
        sFolder = FS9Aircraft("AI_B747-400")
        Using ui As New UiDriver, frm As New AircraftEditor
            frm.Show()
            frm.tbFolder.Text = sFolder
            CallPrivate(frm, "GetAircraftData")
            frm.cbAircraft.SelectedIndex = frm.cbAircraft.FindStringExact("AI B747-400 British Airways")
            frm.chkHeavy.Checked = False
            ' Feet for the parking radius keep the edit.
            frm.rbFt.Checked = True
            Press(frm.btnSaveToFile)
            AircraftCfg.GetAircraftCfgByPath(sFolder, listAgain)
            Assert.Equal("0", AircraftCfg.GetAIDataItem(listAgain, "AI B747-400 British Airways", "atc_heavy"))

            ' Shown again with "0", then two Updates in one display: ticked, then unticked, ends as "0".
            frm.btnSaveToFile.Focus()
            frm.cbAircraft.SelectedIndex = frm.cbAircraft.FindStringExact("AI B747-400 Lufthansa")
            frm.cbAircraft.SelectedIndex = frm.cbAircraft.FindStringExact("AI B747-400 British Airways")
            frm.chkHeavy.Checked = True
            Press(frm.btnSaveToFile)
            frm.chkHeavy.Checked = False
            Press(frm.btnSaveToFile)
        End Using
        AircraftCfg.GetAircraftCfgByPath(sFolder, listAgain)
        Assert.Equal("0", AircraftCfg.GetAIDataItem(listAgain, "AI B747-400 British Airways", "atc_heavy"))
    End Sub

    ' Substitute (MissingACs): the [seek] criteria of aifp.cfg list the installed
    ' candidates; choosing one replaces the missing entry's title and folder, keeps its number and
    ' cruise, and drops it from the missing list.
    <Fact>
    Public Sub SubstituteReplacesTheMissingEntry()
        Reset()
        LoadTestSet()
        Assert.Equal({"AI A321 Iberia"}, Common.listMissingACs.Select(Function(m) m.Title))
        Using frm As New MissingACs
            Assert.False(frm.SubstituteAC(1, New System.Drawing.Point(-1, -1), True))
            Try
                Dim dlg As SelectFromList = CType(GetType(SelectFromList).GetField("frmListSelect", Flags).GetValue(Nothing), SelectFromList)
                Assert.Equal({"AI A319 British Airways", "AI A320 British Airways", "AI B747-400 British Airways"},
                             dlg.lbList.Items.Cast(Of String))
                dlg.lbList.SelectedIndex = 1
                dlg.btnGo.PerformClick()
            Finally
                SelectFromList.CloseDialog()
            End Try
        End Using
        Dim ac As listAC.ACListItem = Common.listAC_Main(1)
        Assert.Equal({"2", "AI A320 British Airways", "450"}, {ac.RefNo.ToString, ac.Title, ac.Cruise.ToString})
        Assert.Equal(FS9Aircraft("AI_A320"), ac.Path.Replace("\", "/"))
        Assert.Empty(Common.listMissingACs)
    End Sub

    ' Re-Number: from a start number, by title, and from a selected entry on; the plans'
    ' AC# follow.
    <Fact>
    Public Sub RenumberRewritesAircraftAndPlanNumbers()
        Reset()
        LoadTestSet()
        listAC.RenumberAircraftFrom(10, 0, False)
        Assert.Equal({10, 11, 12, 13, 14}, Common.listAC_Main.Select(Function(ac) ac.RefNo))
        Assert.Equal({10, 10, 11, 13, 14}, Common.listFP_Main.Select(Function(fp) fp.ACRefNo))

        ' By title, then the list is in number order again.
        listAC.RenumberAircraftFrom(1, 0, True)
        Assert.Equal({"AI A319 British Airways", "AI A320 Lufthansa", "AI A321 Iberia", "AI B737-800 Delta", "AI B747-400 Lufthansa"},
                     Common.listAC_Main.Select(Function(ac) ac.Title))
        Assert.Equal({1, 2, 3, 4, 5}, Common.listAC_Main.Select(Function(ac) ac.RefNo))
        Assert.Equal({"G-EUPA", "G-EUPB"}, Plans(1))
        Assert.Equal({"D-AIPA"}, Plans(2))
        Assert.Equal({"EC-JDR"}, Plans(3))

        ' From the fourth entry on; the first three keep their numbers.
        listAC.RenumberAircraftFrom(40, 3, False)
        Assert.Equal({1, 2, 3, 40, 41}, Common.listAC_Main.Select(Function(ac) ac.RefNo))
        Assert.Equal({"N371DA"}, Plans(40))
    End Sub

    ' Restore Cruise Speeds takes [reference speeds] cruise_speed of each installed title.
    <Fact>
    Public Sub RestoreCruiseSpeedsFromAircraftCfg()
        Reset()
        Dim sMsg As String = ""
        listAC.MakeACListItem(Common.listAC_Main, 1, 300, "AI A319 British Airways", "", -1, sMsg, False, False)
        listAC.MakeACListItem(Common.listAC_Main, 2, 300, "ai b747-400 lufthansa", "", -1, sMsg, False, False)
        listAC.RestoreCruiseSpeeds()
        Assert.Equal({447, 490}, Common.listAC_Main.Select(Function(ac) ac.Cruise))
        Assert.Equal({"AI A319 British Airways", "AI B747-400 Lufthansa"}, Common.listAC_Main.Select(Function(ac) ac.Title))
        Assert.Equal(FS9Aircraft("AI_B747-400"), Common.listAC_Main(1).Path.Replace("\", "/"))
    End Sub

    ' Remove unused (the numbers the plans use are kept), selected and all aircraft.
    <Fact>
    Public Sub RemoveUnusedSelectedAndAllAircraft()
        Reset()
        LoadTestSet()
        Dim listUsed As New List(Of Integer)
        For Each fp As ListFP.FPListItem In Common.listFP_Main
            File_Handling.ListUsedACandAP(fp, listUsed, Nothing, False)
        Next
        listAC.DeleteACListItem_List(Common.listAC_Main, listUsed, False)
        Assert.Equal({1, 2, 4, 5}, Common.listAC_Main.Select(Function(ac) ac.RefNo))

        ' FPE Delete Single (Selected) Aircraft with none selected says so.
        Using ui As New UiDriver
            FPEditor.Open(-1)
            FPEditor.frmFPEditor.mnuAC_DeleteSelected.PerformClick()
            FPEditor.frmFPEditor.Dispose()
            FPEditor.frmFPEditor = Nothing
            Assert.Equal("No aircraft is currently selected", ui.Texts(0))
        End Using

        listAC.DeleteACListItem_RefNo(Common.listAC_Main, 4, True)
        Assert.Equal({1, 2, 5}, Common.listAC_Main.Select(Function(ac) ac.RefNo))

        listAC.DeleteACListItem_List(Common.listAC_Main, New List(Of Integer) From {1, 5}, True)
        Assert.Equal({2}, Common.listAC_Main.Select(Function(ac) ac.RefNo))

        listAC.ClearACList(Common.listAC_Main)
        Assert.Empty(Common.listAC_Main)
        Assert.Equal(1, listAC.GetNextACRefNo)
    End Sub

    ' Replace: the entry is removed and its plans use the other AC#.
    <Fact>
    Public Sub ReplaceRepointsPlansToAnotherNumber()
        Reset()
        LoadTestSet()
        listAC.DeleteACListItem_Index(Common.listAC_Main, listAC.GetACListIndex_RefNo(Common.listAC_Main, 5), True)
        ListFP.SwapFPACRefNo(Common.listFP_Main, 5, 1, False, False)
        Assert.Equal(-1, listAC.GetACListIndex_RefNo(Common.listAC_Main, 5))
        Assert.Equal({"G-EUPA", "G-EUPB", "D-AIPA"}, Plans(1))

        ' Through lbAC's "Replace" and its prompt: text that is not a number is asked again.
        Dim queueInput As New Queue(Of String)({"one", "1"})
        Dim listSeen As New List(Of Windows.Forms.Form)
        Using frm As New Main_Panel, ui As New UiDriver(, Sub(f)
                                                            If listSeen.Contains(f) OrElse f.GetType IsNot GetType(Windows.Forms.Form) Then Return
                                                            listSeen.Add(f)
                                                            f.Controls.OfType(Of Windows.Forms.TextBox).Single.Text = queueInput.Dequeue
                                                            f.DialogResult = Windows.Forms.DialogResult.OK
                                                        End Sub)
            GetType(Main_Panel).GetField("iMouseOverItem", Flags).SetValue(frm, listAC.GetACListIndex_RefNo(Common.listAC_Main, 4))
            Invoke(frm, GetType(Main_Panel), "cmnuAC_Replace_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.Empty(queueInput)
        Assert.Equal({"G-EUPA", "G-EUPB", "N371DA", "D-AIPA"}, Plans(1))
    End Sub

    ' Delete (lbAC context menu): the title's [fltsim.N] section leaves its aircraft.cfg,
    ' the other sections stay, and the entry becomes missing.
    <Fact>
    Public Sub DeleteRemovesTheTitlesFltsimSection()
        Reset()
        LoadTestSet()
        Dim oAC As listAC.ACListItem = Common.listAC_Main(2)
        Dim listLines As New List(Of String)
        Assert.True(AircraftCfg.GetAircraftCfgByPath(oAC.Path, listLines))
        Dim iSection As Integer = AircraftCfg.FindAIData(listLines, oAC.Title)
        For i As Integer = Utilities.FindCfgSectionEnd(listLines, iSection) To iSection Step -1
            listLines.RemoveAt(i)
        Next
        Assert.True(AircraftCfg.SaveAircraftCfg(oAC.Path, listLines))

        Dim listTitles As New List(Of String)
        Dim listAgain As New List(Of String)
        AircraftCfg.GetAircraftCfgByPath(FS9Aircraft("AI_B747-400"), listAgain)
        AircraftCfg.GetAITitles(listAgain, listTitles)
        Assert.Equal({"AI B747-400 British Airways"}, listTitles)
        Assert.Equal(490, AircraftCfg.GetCruiseSpeed(listAgain))
        listAC.FindPathsToACs(Common.listAC_Main, FSVersion.FS9)
        Assert.Equal("", Common.listAC_Main(2).Path)
    End Sub

    ' Check for missing aircraft and textures.
    <Fact>
    Public Sub CheckMissingFindsTitlesAndTextureFolders()
        Reset()
        LoadTestSet()
        Dim listTitles As New List(Of String)
        Dim listTextures As New List(Of String)
        Common.CheckMissingACs(listTitles, listTextures, Common.FSVER_FS9)
        Assert.Equal({"AI A321 Iberia"}, listTitles)
        Assert.Equal({"texture.DAL (AI B737-800 Delta)"}, listTextures)
    End Sub

    ' The installed-title scan keeps every copy of a title (one per folder),
    ' and lookups by title take the first.
    <Fact>
    Public Sub DuplicateInstalledTitlesAreKeptPerFolder()
        Reset()
        Dim listAll As New List(Of ACFileItem)
        Using frm As New CollectAircraft
            frm.MakeAircraftList(Nothing, Common.FSVER_FS9, listAll)
        End Using
        Dim listDup As List(Of ACFileItem) = listAll.Where(Function(a) a.Title = "AI A320 Lufthansa").ToList
        Assert.Equal({"AI_A319", "AI_A320"}, listDup.Select(Function(a) Utilities.GetLastPathElement(a.Folder)).OrderBy(Function(s) s))
        Assert.Equal(1, listAll.GroupBy(Function(a) a.Title.ToUpperInvariant).Count(Function(g) g.Count > 1))
        Using frm As New CollectAircraft
            Assert.Same(listDup(0), frm.GetACFileItem("ai a320 LUFTHANSA", listAll))
        End Using
    End Sub

    ' The missing list carries the plans' registrations and the aifp.cfg [Repaints] data
    ' (title in archive|archive|fltsim file|source|URL); a new zip in the Repaints folder makes the
    ' archive available.
    <Fact>
    Public Sub MissingListReadsRepaintsSectionAndArchives()
        Reset()
        LoadTestSet()
        Dim ma As MissingAC = Common.listMissingACs.Single
        Assert.Equal({"AI A321 Iberia", "2", "1", "  (EC-JDR)"}, {ma.Title, ma.RefNo.ToString, ma.Index.ToString, ma.RegNos})
        ' Main's aircraft menu, opened once while nothing is missing, hides Install, Download and
        ' Assign; they show again once an aircraft is missing.
        Using frm As New Main_Panel
            GetType(Main_Panel).GetField("iMouseOverItem", Flags).SetValue(frm, 1)
            Common.listMissingACs.Clear()
            Invoke(frm, GetType(Main_Panel), "cmnuAC_Open", frm.cmnuAC, New System.ComponentModel.CancelEventArgs)
            Assert.False(frm.cmnuAC_Assign.Available)
            Common.listMissingACs.Add(ma)
            Invoke(frm, GetType(Main_Panel), "cmnuAC_Open", frm.cmnuAC, New System.ComponentModel.CancelEventArgs)
            Assert.True(frm.cmnuAC_Assign.Available And frm.cmnuAC_Assign.Enabled)
        End Using

        Assert.True(Common.ScanRepaints(False))
        ma = Common.listMissingACs.Single
        Assert.Equal({"AI A321 Iberia", "Iberia_A321.zip", "[fltsim.x].txt", "Test repaints", "http://repaints.example/Iberia_A321.zip"},
                     {ma.TitleInArchive, ma.ArchiveName, ma.FltSimFile, ma.GetFrom, ma.URL})
        Assert.False(ma.ArchiveAvailable)

        Assert.False(Common.NewRepaints())
        MakeRepaintZip(Path.Combine(Common.sFolder_Repaints, "Iberia_A321.zip"))
        Assert.True(Common.NewRepaints())
        Assert.False(Common.NewRepaints())
        Common.ScanRepaints(False)
        Assert.True(Common.listMissingACs.Single.ArchiveAvailable)
        Assert.False(Common.listMissingACs.Single.RepaintAvailable)
    End Sub

    ' Only http, https and ftp addresses are handed to the browser.
    <Fact>
    Public Sub DownloadAcceptsOnlyWebAddresses()
        Dim bWeb = Function(s As String) CBool(Invoke(Nothing, GetType(MissingACs), "IsWebUrl", s))
        Assert.True(bWeb("http://repaints.example/Iberia_A321.zip"))
        Assert.True(bWeb(" https://repaints.example/a.zip "))
        Assert.True(bWeb("ftp://repaints.example/a.zip"))
        Assert.False(bWeb("file:///tmp/a.zip"))
        Assert.False(bWeb("Iberia_A321.zip"))
        Assert.False(bWeb(""))
    End Sub

    ' A repaint archive in the Repaints folder is unpacked and staged as
    ' Repaints\<title>\[fltsim.x].txt plus its texture folder.
    <Fact>
    Public Sub ArchiveIsStagedUnderTheAircraftTitle()
        Reset()
        LoadTestSet()
        ' Assign stores the archive's full path, here a rooted path outside the Repaints folder.
        Dim sZip As String = Path.Combine(sSims, "Iberia_A321.zip")
        MakeRepaintZip(sZip)
        Assert.True(Common.ScanRepaints(False))
        Common.listMissingACs.Single.ArchiveName = sZip
        Using frm As New MissingACs
            frm.UnpackArchive(0, False)
        End Using
        Dim sStaged As String = Path.Combine(Common.sFolder_Repaints, "AI A321 Iberia")
        Assert.True(File.Exists(Path.Combine(sStaged, "texture.IBE", "A321_T.bmp")))
        Dim listFltsim As New List(Of String)
        Utilities.ReadTextFile_List(Path.Combine(sStaged, "[fltsim.x].txt"), listFltsim)
        Assert.Equal("[fltsim.x]", listFltsim(0))
        Assert.Equal("IBE", Utilities.GetCfgItem(listFltsim, 0, "texture"))
        Assert.True(Common.listMissingACs.Single.RepaintAvailable)
        Assert.Single(listFltsim.Where(Function(s) s.StartsWith("[")))
        Assert.False(Directory.Exists(Path.Combine(sSims, "Iberia_A321_Unzip")))
    End Sub

    ' Install: the staged repaint goes into the aircraft whose .air file and model folder
    ' it names, as the next [fltsim.N] with the package's [main] airline data and its own
    ' texture folder; the entry gets that folder and the staged copy is removed.
    <Fact>
    Public Sub InstallAddsNextFltsimSectionAndTexture()
        Reset()
        LoadTestSet()
        MakeRepaintZip(Path.Combine(Common.sFolder_Repaints, "Iberia_A321.zip"))
        Common.ScanRepaints(True)
        Using frm As New MissingACs
            Assert.True(frm.InstallRepaint(Common.listMissingACs.Single, False))
        End Using
        Dim sFolder As String = FS9Aircraft("AI_A320")
        Dim listLines As New List(Of String)
        AircraftCfg.GetAircraftCfgByPath(sFolder, listLines)
        Dim iSection As Integer = AircraftCfg.FindAIData(listLines, "AI A321 Iberia")
        Assert.Equal("[fltsim.3]", listLines(iSection))
        Assert.Equal({"A320", "IBE", "EC-JDR", "Speedbird", "BAW", "British Airways"},
                     {"sim", "texture", "atc_id", "atc_airline", "atc_parking_codes", "ui_variation"}.Select(Function(s) Utilities.GetCfgItem(listLines, iSection, s)))
        Dim listTitles As New List(Of String)
        AircraftCfg.GetAITitles(listLines, listTitles)
        Assert.Equal({"AI A320 British Airways", "AI A320 Lufthansa", "AI A320 Air France", "AI A321 Iberia"}, listTitles)
        Assert.True(File.Exists(Path.Combine(sFolder, "texture.IBE", "A321_T.bmp")))
        Assert.Equal(sFolder, Common.listAC_Main(1).Path.Replace("\", "/"))
        Assert.Empty(Common.listMissingACs)
        Assert.False(Directory.Exists(Path.Combine(Common.sFolder_Repaints, "AI A321 Iberia")))
    End Sub

    ' Install Archive: the archive's [fltsim] blocks are renumbered into the chosen aircraft's
    ' aircraft.cfg with its texture folders; a title already installed is cleared, and a texture
    ' folder the archive lacks is reported, while the named .air file and model folder are found.
    <Fact>
    Public Sub InstallArchiveRenumbersBlocksAndReportsProblems()
        Reset()
        LoadTestSet()
        Dim sZip As String = Path.Combine(Common.sFolder_Repaints, "A320_Repaints.zip")
        Using zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.Open(sZip, System.IO.Compression.ZipArchiveMode.Create)
            Using sw As New StreamWriter(zip.CreateEntry("[fltsim.x].txt").Open)
                For Each sBlock As String() In {({"AI A320 Iberia", "IBE"}), ({"AI A320 Lufthansa", "DLH2"}), ({"AI A320 Vueling", "VLG"})}
                    sw.Write("[fltsim.x]" & vbCrLf & "title=" & sBlock(0) & vbCrLf & "sim=A320" & vbCrLf & "model=" & vbCrLf & "texture=" & sBlock(1) & vbCrLf & vbCrLf)
                Next
            End Using
            For Each sTexture As String In {"IBE", "DLH2"}
                Using sw As New StreamWriter(zip.CreateEntry("texture." & sTexture & "/A320_T.bmp").Open)
                    sw.Write("texture stand-in")
                End Using
            Next
        End Using
        Dim sFolder As String = FS9Aircraft("AI_A320")
        Using frm As New Main_Panel, ui As New UiDriver(Function(sText) Windows.Forms.DialogResult.Yes,
                                                         Sub(f)
                                                             If f.Text = "Select archive file" Then
                                                                 f.Controls.OfType(Of Windows.Forms.ComboBox).First(Function(cb) cb.DropDownStyle = Windows.Forms.ComboBoxStyle.DropDown).Text = sZip
                                                                 f.Controls.OfType(Of Windows.Forms.Button).Single(Function(b) b.Text = "Open").PerformClick()
                                                             ElseIf TypeOf f Is TreeView Then
                                                                 CheckFolder(CType(f, TreeView), sFolder)
                                                                 CType(f, TreeView).btnGo.PerformClick()
                                                             End If
                                                         End Sub)
            Invoke(frm, GetType(Main_Panel), "InstallArchive", Nothing, EventArgs.Empty)
            Assert.Contains("One or more errors of the following types exist:   - Duplicate title (archive title cleared)" & vbCrLf & "   - Missing Texture" & vbCrLf & vbCrLf & "Save the repaint archive anyway?", ui.Texts)
        End Using
        Dim listLines As New List(Of String)
        AircraftCfg.GetAircraftCfgByPath(sFolder, listLines)
        Dim listTitles As New List(Of String)
        AircraftCfg.GetAITitles(listLines, listTitles)
        Assert.Equal({"AI A320 British Airways", "AI A320 Lufthansa", "AI A320 Air France", "AI A320 Iberia", "AI A320 Vueling"}, listTitles)
        Assert.Equal("DLH2", Utilities.GetCfgItem(listLines, Utilities.FindCfgSection(listLines, 0, "[fltsim.4]"), "texture"))
        Assert.True(File.Exists(Path.Combine(sFolder, "texture.IBE", "A320_T.bmp")))
    End Sub

    ' Add Single Livery: the plans with the registration get a new entry made from the
    ' chosen aircraft, its title suffixed with the registration when the repaint is not installed.
    <Fact>
    Public Sub SingleLiveryAddsEntryAndRepointsItsPlans()
        Reset()
        LoadTestSet()
        Dim listTitles As New List(Of String)
        Dim listCandidates As New List(Of Object)
        Common.ListACsWithRegNo("n371da", listTitles, listCandidates)
        Assert.Equal({"AI B737-800 Delta"}, listTitles)
        Using frm As New Main_Panel
            GetType(Main_Panel).GetField("sRegNo_SingleLivery", Flags).SetValue(frm, New String() {"N371DA"})
            GetType(Main_Panel).GetField("bSLInstalled", Flags).SetValue(frm, False)
            Assert.True(CBool(Invoke(frm, GetType(Main_Panel), "DoSingleLivery", listCandidates, New List(Of Integer) From {0})))
        End Using
        Dim ac As listAC.ACListItem = Common.listAC_Main.Last
        Assert.Equal({"6", "AI B737-800 Delta-N371DA", "453"}, {ac.RefNo.ToString, ac.Title, ac.Cruise.ToString})
        Assert.Equal({"N371DA"}, Plans(6))
        Assert.Empty(Plans(4))

        ' The button's passes (registration, not installed, base aircraft) each start from empty
        ' lists, so the second pass applies its own aircraft.
        Dim queueRegs As New Queue(Of String)({"G-EUPA", "EC-JDR", ""})
        Dim listSeen As New List(Of Windows.Forms.Form)
        Using frm As New Main_Panel, ui As New UiDriver(Function(sText) Windows.Forms.DialogResult.No,
                                                         Sub(f)
                                                             If listSeen.Contains(f) Then Return
                                                             listSeen.Add(f)
                                                             If f.GetType Is GetType(Windows.Forms.Form) Then
                                                                 f.Controls.OfType(Of Windows.Forms.TextBox).Single.Text = queueRegs.Dequeue
                                                                 f.DialogResult = Windows.Forms.DialogResult.OK
                                                             ElseIf TypeOf f Is SelectFromList Then
                                                                 CType(f, SelectFromList).lbList.SelectedIndex = 0
                                                                 CType(f, SelectFromList).btnGo.PerformClick()
                                                             End If
                                                         End Sub)
            Raise(frm.btnSingleLivery, "OnClick", EventArgs.Empty)
        End Using
        Assert.Equal({"AI A319 British Airways-G-EUPA", "AI A321 Iberia-EC-JDR"}, Common.listAC_Main.Skip(6).Select(Function(a) a.Title))
    End Sub

    ' Add Special Liveries: both [SpecialLivery.N] records are listed; installing one makes
    ' Texture.<Livery_Name> and the next [Fltsim.N] in the base aircraft's aircraft.cfg, a new
    ' entry with the base aircraft's cruise, and re-points the plans with its registration.
    <Fact>
    Public Sub SpecialLiveryWritesFltsimTextureAndEntry()
        Reset()
        LoadTestSet()
        Dim sTexture As String = Path.Combine(sSims, "Star Alliance textures")
        Directory.CreateDirectory(sTexture)
        File.WriteAllText(Path.Combine(sTexture, "A320_T.bmp"), "texture stand-in")

        Dim sBase As String = Common.listAC_Main(4).Path.Replace("\", "/")
        Dim listLines As New List(Of String)
        AircraftCfg.GetAircraftCfgByPath(sBase, listLines)
        Dim nNext As Integer = Common.NextFltSimItem(listLines, 0)

        SpecialLivery.open(Path.Combine(Data, "SpecialLiveries_H7.cfg"))
        Dim frm As SpecialLivery = CType(GetType(SpecialLivery).GetField("frmSpecialLivery", Flags).GetValue(Nothing), SpecialLivery)
        Try
            Assert.Equal(2, frm.lbSL.Items.Count)
            Dim special As Object = frm.lbSL.Items(1)
            Assert.Equal("Lufthansa A320 (Star Alliance)", special.GetType.GetField("Title", Flags).GetValue(special))
            special.GetType.GetField("Path_Texture", Flags).SetValue(special, sTexture)
            frm.lbSL.SelectedIndex = 1
            ' btnInstall_Click splits the registrations into sReg first.
            GetType(SpecialLivery).GetField("sReg", Flags).SetValue(frm, Split(CStr(special.GetType.GetField("Registration", Flags).GetValue(special)), ","))

            Dim listTitles As New List(Of String)
            Dim listCandidates As New List(Of Object)
            Common.ListACsWithRegNo("D-AIPA", listTitles, listCandidates)
            Assert.Equal({"AI A320 Lufthansa"}, listTitles)
            Assert.True(CBool(Invoke(frm, GetType(SpecialLivery), "DoSpecialLivery", listCandidates, New List(Of Integer) From {0})))
            Assert.Equal(1, frm.lbSL.Items.Count)
        Finally
            SpecialLivery.CloseDialog()
        End Try

        listLines.Clear()
        AircraftCfg.GetAircraftCfgByPath(sBase, listLines)
        Dim iSection As Integer = AircraftCfg.FindAIData(listLines, "Lufthansa A320 (Star Alliance)")
        Assert.Equal("[Fltsim." & nNext.ToString & "]", listLines(iSection))
        Assert.Equal({"Lufthansa", "Lufthansa", "DLH", "Star Alliance"},
                     {"atc_airline", "ui_variation", "atc_parking_codes", "texture"}.Select(Function(s) Utilities.GetCfgItem(listLines, iSection, s)))
        Assert.True(File.Exists(Path.Combine(sBase, "Texture.Star Alliance", "A320_T.bmp")))
        ' The cruise is the base aircraft's (AC#5, 460 kts), not that of the list entry at the
        ' livery's position in its own list.
        Dim ac As listAC.ACListItem = Common.listAC_Main.Last
        Assert.Equal({"6", "Lufthansa A320 (Star Alliance)", "460"}, {ac.RefNo.ToString, ac.Title, ac.Cruise.ToString})
        Assert.Equal({"D-AIPA"}, Plans(6))
    End Sub

    '--------------------------------------------------------------------------------------------
    ' Rules the jobs rest on.

    ' [fltsim.N] numbering: the next free number is one above the highest, whatever the gaps or
    ' case, and the insert point is the end of the last [fltsim.] section.
    <Fact>
    Public Sub FltsimNumberingIsOneAboveTheHighest()
        Dim iEnd As Integer
        Dim listLines As New List(Of String) From {"[fltsim.0]", "title=A", "", "[FLTSIM.3]", "title=B", "[fltsim.1]", "title=C", "", "[general]", "category=airplane"}
        Assert.Equal(4, Common.NextFltSimItem(listLines, iEnd))
        Assert.Equal(7, iEnd)
        Assert.Equal(0, Common.NextFltSimItem(New List(Of String) From {"[general]", "category=airplane"}, iEnd))
        Assert.Equal(0, iEnd)
    End Sub

    ' Titles match ordinally ignoring case in the list, in aircraft.cfg and among installed
    ' aircraft; a duplicate title is added with a warning, or refused in bulk mode (-2); a
    ' duplicate number is always refused.
    <Fact>
    Public Sub TitleMatchingIgnoresCase()
        Reset()
        LoadTestSet()
        Assert.Equal(1, listAC.GetACListIndex_Title(Common.listAC_Main, "ai a321 IBERIA"))
        Assert.Equal(0, listAC.GetACListItem_Title(Common.listAC_Main, "AI A999").RefNo)
        Dim listLines As New List(Of String)
        AircraftCfg.GetAircraftCfgByPath(FS9Aircraft("AI_A320"), listLines)
        Assert.Equal(AircraftCfg.FindAIData(listLines, "AI A320 Air France"), AircraftCfg.FindAIData(listLines, "ai a320 air FRANCE"))
        Assert.Equal(-1, AircraftCfg.FindAIData(listLines, "AI A320 Air Franc"))

        Dim sMsg As String = ""
        Assert.Equal(5, listAC.MakeACListItem(Common.listAC_Main, 7, 447, " ai a320 LUFTHANSA ", "", -1, sMsg, False, False))
        Assert.Equal("An aircraft with the title ""ai a320 LUFTHANSA"" is already in the Aircraft List", sMsg)
        Assert.Equal(-1, listAC.MakeACListItem(Common.listAC_Main, 8, 447, "AI A320 Lufthansa", "", -2, sMsg, False, False))
        Assert.Equal(-1, listAC.MakeACListItem(Common.listAC_Main, 3, 447, "AI A320 Air France", "", -1, sMsg, False, False))
        Assert.Equal("AC#3 already exists in the Aircraft List", sMsg)
        Assert.Equal(6, Common.listAC_Main.Count)
    End Sub

    ' The search criteria of Common.ListOfSelectedACs: "field=value" per [fltsim] field (Callsign,
    ' Airline and ICAO match as substrings), a bare value against every field, "*" for all, and
    ' criteria separated by "|" each adding their matches. Each title is listed once, sorted.
    <Fact>
    Public Sub SearchCriteriaOfListOfSelectedACs()
        Reset()
        Dim listFound As New List(Of String)
        Dim onGo As Common.OnGo = Function(ByRef listCand As List(Of Object), ByRef indices As List(Of Integer))
                                      listFound = listCand.Select(Function(o) CType(o, ACFileItem).Title).ToList
                                      Return False
                                  End Function
        Dim search = Function(sCriteria As String) As List(Of String)
                         Dim listCand As New List(Of Object)
                         Try
                             Common.ListOfSelectedACs("Search", "Go", New System.Drawing.Point(-1, -1), True, listCand, sCriteria, onGo)
                         Finally
                             SelectFromList.CloseDialog()
                         End Try
                         Return listFound
                     End Function

        Assert.Equal({"AI A319 British Airways", "AI A320 British Airways", "AI B747-400 British Airways"}, search("Callsign=speedbird"))
        Assert.Equal({"AI A320 Lufthansa", "AI B747-400 Lufthansa"}, search("Airline=hans"))
        Assert.Equal({"AI B737-800 KLM"}, search("ICAO=KLM"))
        Assert.Equal({"AI A320 Air France"}, search("title=ai a320 air france"))
        Assert.Equal({"AI B737-800 Delta"}, search("Delta Air Lines"))
        Assert.Equal({"AI A319 British Airways", "AI A320 British Airways", "AI B737-800 KLM", "AI B747-400 British Airways"},
                     search("Callsign=Speedbird|KLM"))
        Assert.Equal(9, search("*").Count)
    End Sub

End Class
